' Wraps one shared log4net logger behind static methods. Configure stores two context properties
' and then loads a watched XML configuration; the properties are set first so that the
' configuration finds them set when it is loaded. ChangeLogFile retargets rolling file appenders
' after configuration, and the level methods forward plain strings. LogException walks an
' exception chain through GetInnerExceptions. TransformeCStr turns common scalar values into
' strings.
Imports System.IO
Imports log4net
Imports log4net.Util
Imports log4net.Repository.Hierarchy
Imports System.Reflection

Public Class MyLog
    ''' <summary>
    ''' Resolved once, when the type is initialised, and named after MyLog, so every entry carries
    ''' this logger's name rather than the caller's.
    ''' </summary>
    Private Shared ReadOnly logger As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    Public Shared Sub Configure(log4netConfigFile As String, PrefixeBdd As String, TypeServicePP As String, Optional InfosAdditionnelles As String = "")

        GlobalContext.Properties("PrefixeBdd") = PrefixeBdd
        ' Example: "ScriptPostTeletrans" with extra "X" becomes "ScriptPostTeletrans_X"; with an
        ' empty extra it stays unchanged.
        Dim typeService As String = If(String.IsNullOrEmpty(InfosAdditionnelles), TypeServicePP, String.Format("{0}_{1}", TypeServicePP, InfosAdditionnelles))
        GlobalContext.Properties("TypeService") = typeService
        ' ConfigureAndWatch also reloads the configuration whenever the file changes.
        log4net.Config.XmlConfigurator.ConfigureAndWatch(New FileInfo(log4netConfigFile))
    End Sub

    Public Shared Sub ChangeLogFile(cheminFichierLog As String)
        ' Any exception is swallowed, so a failed change leaves logging going to the previous file
        ' without notice.
        Try
            ' This gets the Log4NET "logger repository" so that we can access the 
            ' defined appenders
            Dim repository As log4net.Repository.Hierarchy.Hierarchy = TryCast(LogManager.GetRepository(), log4net.Repository.Hierarchy.Hierarchy)

            ' The log4net configure must have successfully run for us to be able to do 
            ' anything
            If repository IsNot Nothing AndAlso repository.Configured Then

                ' This enumerates through the configured appenders to find the
                ' rolling file appenders to update.
                For Each appender As log4net.Appender.IAppender In repository.GetAppenders()
                    ' TypeOf also matches subclasses of RollingFileAppender; every other appender
                    ' keeps its target.
                    If TypeOf appender Is log4net.Appender.RollingFileAppender Then
                        Dim fileAppender As log4net.Appender.RollingFileAppender = CType(appender, log4net.Appender.RollingFileAppender)

                        ' Actually change the path for the log file
                        fileAppender.File = cheminFichierLog

                        ' Tells the RollingFileAppender to update based on the changes 
                        ' made above.
                        fileAppender.ActivateOptions()
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the outer exception as BASE_EX, then each nested one numbered from 1. Example: A
    ''' wrapping B wrapping C logs BASE_EX A, INNER_EX 1 B, INNER_EX 2 C.
    ''' </summary>
    Public Shared Sub LogException(e As Exception)
        Dim i As Integer = 0
        ' Returning here also keeps GetInnerExceptions from receiving Nothing.
        If e Is Nothing Then
            Exit Sub
        End If
        [Error]($"BASE_EX : {e.Message} {e.StackTrace}")
        i += 1
        ' Skip(1) drops the first yielded item, which is e itself and was already logged as
        ' BASE_EX.
        For Each oException As Exception In GetInnerExceptions(e).Skip(1)
            [Error]($"INNER_EX {i} : {oException.Message} {oException.StackTrace}")
            i += 1
        Next
    End Sub

    Public Shared Sub [Error](s As String)
        logger.Error(s)
    End Sub
    ''' <summary>
    ''' Functional errors are written at Info level with a prefix, not at Error level.
    ''' </summary>
    Public Shared Sub ErreurFonctionnelle(s As String)
        logger.Info($"ERREUR_FONCTIONNELLE {s}")
    End Sub
    Public Shared Sub Fatal(s As String)
        logger.Fatal(s)
    End Sub

    Public Shared Sub Debug(s As String)
        logger.Debug(s)
    End Sub

    Public Shared Sub Info(s As String)
        logger.Info(s)
    End Sub
    Public Shared Sub Warning(s As String)
        logger.Warn(s)
    End Sub

    ''' <summary>
    ''' The blnUseNothing flag only applies to DBNull; a Nothing input returns "" in every case.
    ''' </summary>
    Public Shared Function TransformeCStr(objObject As Object, Optional blnUseNothing As Boolean = False, Optional blnTrim As Boolean = True) As String
        '----------------------------------------------------------------------------------
        'En entrée : un object 
        '----------------------------------------------------------------------------------

        'Met à Nothing les string vides, si demandé

        'Trim les string, si demandé

        'En sortie : string vide si objet null, valeur sinon
        '----------------------------------------------------------------------------------

        Dim strType As String

        If objObject Is Nothing Then
            Return ""

        ElseIf IsDBNull(objObject) Then

            If blnUseNothing Then
                Return Nothing
            End If
            Return ""

        Else

            ' Types are compared by their full name, so only the seven listed types produce text;
            ' Long, Single, Byte, Char or an enum return "". Example: " abc " with blnTrim gives
            ' "abc".
            strType = objObject.GetType.ToString()

            If strType = GetType(String).ToString() Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                Return objObject.ToString()
            ElseIf strType = GetType(Date).ToString() Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                Return objObject.ToString()
            ElseIf strType = GetType(Integer).ToString Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                Return objObject.ToString()
            ElseIf strType = GetType(Double).ToString() Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                Return objObject.ToString()
            ElseIf strType = GetType(Decimal).ToString() Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                Return objObject.ToString()
            ElseIf strType = GetType(Int16).ToString() Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                Return objObject.ToString()
            ElseIf strType = GetType(Boolean).ToString() Then
                If blnTrim Then
                    Return objObject.ToString.Trim()
                End If
                ' Boolean text is trimmed on both branches, which makes blnTrim irrelevant for it.
                Return objObject.ToString.Trim()
            Else
                Return ""
            End If
        End If

    End Function

    ''' <summary>
    ''' Retourne toutes les innerExceptions a partir d'une exception.
    ''' </summary>
    Public Shared Iterator Function GetInnerExceptions(ex As Exception) As IEnumerable(Of Exception)
        ' In an iterator this check runs only when enumeration starts, not when the function is
        ' called.
        If ex Is Nothing Then
            Throw New ArgumentNullException("ex")
        End If
        Dim innerException As Exception = ex
        ' Do...Loop While yields ex itself before testing, then follows only the single
        ' InnerException link until it is Nothing.
        Do
            Yield innerException
            innerException = innerException.InnerException
        Loop While innerException IsNot Nothing
    End Function
End Class
