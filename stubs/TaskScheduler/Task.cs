// Stand-in for the TaskScheduler package's Task and TaskDefinition: a registered task as the
// stand-in TaskService keeps it (one XML file per task). Only the members LanteNo uses are here.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public class Task
    {
        internal Task(string name, TaskDefinition definition, string account, string logonType)
        {
            Name = name;
            Definition = definition;
            Account = account;
            LogonType = logonType;
        }

        public string Name { get; }
        public TaskDefinition Definition { get; }
        // Nothing is ever run, so this stays DateTime.MinValue.
        public DateTime LastRunTime { get; private set; }
        internal string Account { get; }
        internal string LogonType { get; }

        internal void Save(string file)
        {
            RegistrationInfo ri = Definition.RegistrationInfo;
            new XElement("Task",
                new XAttribute("name", Name), new XAttribute("account", Account), new XAttribute("logonType", LogonType),
                new XAttribute("lastRun", Format(LastRunTime)),
                new XElement("RegistrationInfo", new XAttribute("date", Format(ri.Date)),
                    new XAttribute("author", ri.Author ?? ""), new XAttribute("description", ri.Description ?? ""),
                    new XAttribute("version", ri.Version?.ToString() ?? "")),
                Definition.Triggers.Select(t => new XElement("Trigger", new XAttribute("type", t.TriggerType),
                    new XAttribute("start", Format(t.StartBoundary)),
                    new XAttribute("days", t is WeeklyTrigger w ? (int)w.DaysOfWeek : 0),
                    new XAttribute("interval", t.Repetition.Interval), new XAttribute("duration", t.Repetition.Duration),
                    new XAttribute("stopAtDurationEnd", t.Repetition.StopAtDurationEnd))),
                Definition.Actions.Select(a => new XElement("Exec", new XAttribute("path", a.Path), new XAttribute("arguments", a.Arguments ?? ""))))
                .Save(file);
        }

        internal static Task Load(string file)
        {
            XElement x = XElement.Load(file);
            TaskDefinition def = new TaskDefinition();
            XElement ri = x.Element("RegistrationInfo");
            def.RegistrationInfo.Date = Parse((string)ri.Attribute("date"));
            def.RegistrationInfo.Author = (string)ri.Attribute("author");
            def.RegistrationInfo.Description = (string)ri.Attribute("description");
            if (Version.TryParse((string)ri.Attribute("version"), out Version v)) def.RegistrationInfo.Version = v;
            foreach (XElement t in x.Elements("Trigger"))
            {
                Trigger trigger;
                // Any trigger type other than Weekly is read back as a DailyTrigger, whereas the
                // real library keeps each trigger type (time, logon, boot and others) distinct.
                if ((string)t.Attribute("type") == TaskTriggerType.Weekly.ToString())
                    trigger = new WeeklyTrigger { DaysOfWeek = (DaysOfTheWeek)(int)t.Attribute("days") };
                else
                    trigger = new DailyTrigger();
                trigger.StartBoundary = Parse((string)t.Attribute("start"));
                trigger.Repetition = new RepetitionPattern((TimeSpan)t.Attribute("interval"),
                    (TimeSpan)t.Attribute("duration"), (bool)t.Attribute("stopAtDurationEnd"));
                def.Triggers.Add(trigger);
            }
            foreach (XElement a in x.Elements("Exec"))
                def.Actions.Add(new ExecAction((string)a.Attribute("path"), (string)a.Attribute("arguments")));
            return new Task((string)x.Attribute("name"), def, (string)x.Attribute("account"), (string)x.Attribute("logonType"))
            {
                LastRunTime = Parse((string)x.Attribute("lastRun"))
            };
        }

        private static string Format(DateTime d)
        {
            return d.ToString("o", CultureInfo.InvariantCulture);
        }

        private static DateTime Parse(string s)
        {
            return DateTime.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
        }
    }

    public class TaskDefinition
    {
        public RegistrationInfo RegistrationInfo { get; } = new RegistrationInfo();
        public List<Trigger> Triggers { get; } = new List<Trigger>();
        public List<ExecAction> Actions { get; } = new List<ExecAction>();
    }

    public class RegistrationInfo
    {
        public string Description { get; set; }
        public string Author { get; set; }
        public DateTime Date { get; set; }
        public Version Version { get; set; }
    }

    public class ExecAction
    {
        /// <summary>
        /// Only a path and arguments are kept; the library's ExecAction also carries a working
        /// directory, for which this stub has no member.
        /// </summary>
        public ExecAction(string path, string arguments)
        {
            Path = path;
            Arguments = arguments;
        }

        public string Path { get; }
        public string Arguments { get; }
    }
}
