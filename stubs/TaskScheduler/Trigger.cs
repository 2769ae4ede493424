// Stand-in for the TaskScheduler package's triggers (weekly, daily with a repetition) and the
// enums LanteNo uses. They only hold values: the stand-in TaskService never fires them.
using System;

namespace Microsoft.Win32.TaskScheduler
{
    public abstract class Trigger
    {
        public DateTime StartBoundary { get; set; }
        public abstract TaskTriggerType TriggerType { get; }
        public RepetitionPattern Repetition { get; set; } = new RepetitionPattern(TimeSpan.Zero, TimeSpan.Zero, false);
    }

    public class WeeklyTrigger : Trigger
    {
        public DaysOfTheWeek DaysOfWeek { get; set; } = DaysOfTheWeek.Sunday;
        public override TaskTriggerType TriggerType => TaskTriggerType.Weekly;
    }

    public class DailyTrigger : Trigger
    {
        public override TaskTriggerType TriggerType => TaskTriggerType.Daily;
    }

    public class RepetitionPattern
    {
        public RepetitionPattern(TimeSpan interval, TimeSpan duration, bool stopAtDurationEnd)
        {
            Interval = interval;
            Duration = duration;
            StopAtDurationEnd = stopAtDurationEnd;
        }

        /// <summary>
        /// Interval, Duration and StopAtDurationEnd can only be set through the constructor in this
        /// stub, unlike the package, where each of them has a setter.
        /// </summary>
        public TimeSpan Interval { get; }
        public TimeSpan Duration { get; }
        public bool StopAtDurationEnd { get; }
    }

    public enum TaskTriggerType
    {
        Daily = 2,
        Weekly = 3
    }

    [Flags]
    public enum DaysOfTheWeek : short
    {
        Sunday = 1,
        Monday = 2,
        Tuesday = 4,
        Wednesday = 8,
        Thursday = 16,
        Friday = 32,
        Saturday = 64,
        AllDays = 127
    }
}
