/*
 * Holds a scheduling request of type, days, time of day and interval, and turns its time string
 * into a start moment on the current day.
 */
using System;

namespace LanteNoDll
{
    public class ParametersTaskInstaller
    {
        public ParametersTaskInstaller(string type, string jours, string heure, int interval)
        {
            Type = type;
            Jours = jours;
            Heure = heure;
            Interval = interval;
        }

        public int Interval { get; set; }
        public string Heure { get; set; }
        public string Jours { get; set; }
        public string Type { get; set; }

        /// <summary>
        /// Parses Heure as H:M:S onto today's local date, computed again on each read: 08:30:00
        /// gives today at 08:30:00. A non-numeric part counts as 0, so 8:x:5 gives 08:00:05. A null
        /// or empty Heure, or one without exactly three parts, returns default(DateTime).
        /// Out-of-range values such as 25:00:00 make the DateTime constructor throw.
        /// </summary>
        public DateTime DateDepart
        {
            get {

                if (Heure != null && Heure.Length > 0)
                {
                    int heures = 0;
                    int minutes = 0;
                    int secondes = 0;
                    var tabVal = Heure.Split(new char[] {':'});
                    if (tabVal.Length != 3)
                    {
                        return new DateTime();
                    }
                    if (!int.TryParse(tabVal[0],out heures))
                    {
                        heures= 0;
                    }
                    if (!int.TryParse(tabVal[1], out minutes))
                    {
                        minutes = 0;
                    }
                    if (!int.TryParse(tabVal[2], out secondes))
                    {
                        secondes = 0;
                    }

                    var dateVal = DateTime.Today;
                    return new DateTime(dateVal.Year, dateVal.Month, dateVal.Day,
                        heures, minutes, secondes);

                }
                else
                {
                    return new DateTime();
                }
            }
        }
    }
}
