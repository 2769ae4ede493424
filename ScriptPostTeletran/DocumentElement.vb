''' <summary>
''' XML-serializable shape of a root element holding repeated dtActionsPersonnalisees entries, each
''' carrying one InfoPerso string. Parametres.Perso_Actions decodes a stored Base64 setting into
''' this type, then deserializes each InfoPerso text a second time as its own XML document.
''' </summary>
<System.Serializable(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True),
 System.Xml.Serialization.XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class DocumentElement

    Private dtActionsPersonnaliseesField() As DocumentElementDtActionsPersonnalisees

    <System.Xml.Serialization.XmlElement("dtActionsPersonnalisees")>
    Public Property dtActionsPersonnalisees() As DocumentElementDtActionsPersonnalisees()
        Get
            Return Me.dtActionsPersonnaliseesField
        End Get
        Set(value As DocumentElementDtActionsPersonnalisees())
            Me.dtActionsPersonnaliseesField = value
        End Set
    End Property
End Class

<System.Serializable(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True)>
Public Class DocumentElementDtActionsPersonnalisees

    Private infoPersoField As String

    ''' <summary>
    ''' Holds raw XML text, not a decoded object, so a second deserialization is needed to use it.
    ''' </summary>
    Public Property InfoPerso() As String
        Get
            Return Me.infoPersoField
        End Get
        Set(value As String)
            Me.infoPersoField = value
        End Set
    End Property
End Class
