/*
 * Works out a numeric Level, a FeatureSet of strings and a Label once per application domain, by
 * passing values obtained through Read() from three static string tables to RSIFTA.Inst.JobExists.
 * The static constructor builds the only instance, whose constructor runs Init, so these values
 * are fixed from the first use of the type and never reassigned. Init first picks Level and
 * FeatureSet, then tries the boolean properties in a fixed priority order to pick Label. Each
 * property compares Level with fixed numbers and, for some, checks which Features entries are
 * present in FeatureSet. Deriving from MarshalByRefObject lets other application domains reach the
 * instance by reference.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ELDENIA.ADK.UI;

namespace ELDENIA
{
    public class Edgtr : MarshalByRefObject
    {
        /// <summary>
        /// Sole instance, assigned by the static constructor before any member of the type is used;
        /// Inst only hands it out.
        /// </summary>
        private static Edgtr _inst;

        /// <summary>
        /// Runs once per application domain, so Init's probing happens once and its results stay as
        /// they are for the life of that domain.
        /// </summary>
        static Edgtr()
        {
            _inst = new Edgtr();
        }

        private Edgtr()
        {
            Init();
        }

        public static Edgtr Inst
        {
            get { return _inst; }
        }

          /// <summary>
          /// Init scans this table in array order, and the first key whose Read() value passes
          /// JobExists sets Level. An earlier entry therefore outranks a later one whatever its
          /// number. Entries 6 and 7 are also tested directly before the scan.
          /// </summary>
          private static KeyValuePair<string, int>[] Levels =
        {
            new KeyValuePair<string, int>("wsB26uT3V7dUvM94+4bLfG3PT8o6/Qk5X+gCStaxrIOOp5oDMzC2Vw==", 10),
            new KeyValuePair<string, int>("uj1todgdT7k3GMqLnqIB8gZqqfwdn+dOqXaajM719o4O439eqp/+pg==", 9),
            new KeyValuePair<string, int>("quSoRgapDZqr5umxAPwf7wuWHf94eqxM6TVn0CsTUIlLuQ1Hzqvjzw==", 8),
            new KeyValuePair<string, int>("nvL/ykGH1Pj3rwFCBFQHUeSrgIdOv/2gAPeP3yFv/KdMG7nMeOTP4g==", 5),
            new KeyValuePair<string, int>("JsmZSu+d1pk/d+0bHVw1ziNrXmJv0beM6W4Mbz4M5dXWbVJI6gh4hw==", 1),
            new KeyValuePair<string, int>("2ZNUm02prjKgtybifxG2ZCEX2rGb/Z6D1njyJdEOlDBCb7NDF2//Yg==", -2),
            new KeyValuePair<string, int>("XxPX1o2c6xGsI7I/ruSo1ocJWqCH8Yi5pD0nxKMsqsRzz6vkr9um/A==", 15),
            new KeyValuePair<string, int>("2lvF6NafXwqjBq6/ugoA11VB9ZkZx/ngww8ntXYupxS54B+bT3LwZg==", 15),
            new KeyValuePair<string, int>("y+4MQC8ClgRTLJaWUhdkl/iSg6UEaBvD3c3w7mD96qmhBSqwSDuvow==", 12)
        };
        /// <summary>
        /// Init indexes this table directly when choosing Label, and the indexes do not follow the
        /// order of its checks.
        /// </summary>
        private static string[] Labels =
        {
          "xxtKfxc6b7eiG/czhtnmaFR5nZnCsQxEwMS8gA+KUSdHH0FgnQyYT7PKkQo6rHZ4brg=",
          "xxtKfxc6b7eiG/czhtnmBFR5nZnC4QxEwOS8gA//USdHbEFgnQyYT7PKkQo6rHZ4brg=",
          "xxtKfxc6b6KiHPcEhpjmBlQwnZ/C3gxewK28hw+KURZHH0FgnQyYXrPKkQc6rHZ4bqo=",
          "xxtKfxdUb6SiHfcFhormAVR/nZrC1QwKwIG8jw/+UT1HdkEPnQyYXbPKkQI6oXZ4bqQ=",
          "xxtKfxc6b7iiCvcEhonmDVRjnaXCxQxfwK28jA+KUTZHH0FgnQyYSLPKkUM6oXZ4br8=",
          "AutViz0WIDhINrbMpBwiJf4tCoj90AtP4XILDgejTO5J/L8Nm5dsFQd6IJ+rnE68xIZo8ChEZSiZ81WkErBGBiv4Deo676nVaQHnB+bZUnwT3GxecmwRd6n2qZGFP+2bp4eTaC9K9n+Jkp5rs9zl0pXBk+vTuou5oikUhtwC3JYYvezPQYgGIZQeWie3ewP4gaVXuGAqDUhsvB8yu+lZvTh4wpj8AdUawmjlOanP07rXGqua71+tWwJGPbl6m+WZDyhteSo2tWQ=",
          "xxtKfxc6b7eiHfdWhovmDVR1nZrC3AxFwLS8nQ/kUSVHa0FgnQyYQLPKkQY6jHZ4brg=",
          "xxtKfxc6b6OiEfcThpTmaFQQnfbCsQwqwMS8nQ+KUVNHH0FgnQyYX7PKkWM6yHZ4bqU=",
          "x31M2kUZ8lHW6bndv99DCXAJC83jgvgfG81Yd541BMRx1ZjPQmG2ylBkmizzNr4nAMA=",
          "x31M2kUS8kDWm7ndv75DCXBnC7njgvgCG6JYd541BMRxzZjPQgi2ylBkmifzIb4nAMA=",
          "x31M2kUb8lHW9rnZv9tDCXBnC9fjgvgDG6JYd541BMRxzpjPQny2ylBkmibzNr4nAMA="
        };
        /// <summary>
        /// Candidates for FeatureSet. The properties below refer to them by index, so inserting or
        /// reordering entries changes what each property tests.
        /// </summary>
        private static string[] Features =
        {
          "94H3e5xNjFinxkluDolr5N+GvB26u/RtLULjrbQByYhaxirxXnsROQ==",
          "9+P51ZpHJDmiG6uXF+YHYobQbXe4m8PvC+505ktbvaW2lNxfEdUwpg==",
          "9+P51ZpHJDmiG6uXF+YHZ4bQbXe4nsPsC+505ktbvaW2lNxfEdUwpg==",
          "90b8L42jo+141YFLYBCccdEU2/yLfSzP3vwJnaIKZUXI5G31TUKRXA==",
          "96j+iTqbpc7kl7UllseKgz2DCHx7wptDjqcAVX/zZLJrnS0TePKqSQ==",
          "96j+iTqbpc7kl7UllseKgz2OCHB7wptDjqcAVX/zZLJrnS0TePKqSQ==",
          "+AoB4zvB5p3oR3Z62SeS2URV4ms3A9AfnX78Ua+JkRzZCum45lohrA==",
          "+G0DPf0TJub9vSPWii+Y1nSYEm/uElVTi3KMxBLQQwRXDXD9V56Wvw==",
          "+G0DPf0TJub9vSPWii+Y1nSYEm/uElVTi3KMxBLQQwRXDnD9V56Wvw==",
          "+M8Flx1/IfmFyIGFYCrp3f63tyhT3Uf0S4AQOqUhZ3JkWw0Ta3TG8w==",
          "+DEI8fcQnX6tbkXeq5J5GwD2gB02SaZIxf9wG6f/hbNcMcDslSxl7A==",
          "+JQKSz2r6AtxcdmyaaYTQCnCfc3Wh6WfenOX+6YuYGenCrU4R01Njw==",
          "+JQKSz266AtxcdmyaaYTQCnCfdzWgKWfenOX+6YuYGenCrU4R21NuA==",
          "+PYMpVofzkiNjzWmanji9vXfbwrjcFVMdMkWBxT1yGIol8pPaMcYGg==",
          "+FgP/2kjnP9TWx9PYF2dT1p+gV9e+LGUVJYEam8e7m9+S0YZhErpuQ==",
          "+LsRWVZq06IZy7OH7p9pdKmvm9o4bgsSRPodJ9Z9TwmPr6ZG86BXsw==",
          "+B0Usw/DtUBjymL2XjbqOEmBYqWIlixp731PCfQ1zOPsY90l+kJ/Sg==" 
        };

        /// <summary>
        /// Returning null gives the remoting lease an unlimited lifetime, so a proxy to the
        /// singleton is not disconnected by lease expiry.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        public int Level { get; private set; }
        public string Label { get; private set; }

        /// <summary>
        /// Holds the Read() values of the Features entries that passed JobExists, or only
        /// Levels[7]'s value when Init took its first branch and that key passed. It is left
        /// unassigned when Levels[6] passes but Levels[7] does not.
        /// </summary>
        public string[] FeatureSet { get; private set; }

        /// <summary>
        /// Level 15 can only come from entries 6 and 7, the two Levels entries that carry that
        /// value.
        /// </summary>
        public bool Mded { get { return Level == 15; } }

        /// <summary>
        /// Requires the same value that Init's first branch places in FeatureSet when Levels[7]
        /// passes.
        /// </summary>
        public bool Ded { get { return Level == 15 && FeatureSet.Contains(Levels[7].Key.Read()); } }

        public bool Bped { get { return Level == 12; } }

        /// <summary>
        /// Among the values in Levels, this holds for 8, 9, 10, 12 and 15.
        /// </summary>
        public bool Sedu { get { return Level >= 8; } }

        /// <summary>
        /// Holds only when FeatureSet contains thirteen Features entries: every index from 0 to 14
        /// except 5 and 12. Entries 15 and 16 are not consulted.
        /// </summary>
        private bool HasEsb()
        {
            return FeatureSet.Contains(Features[0].Read()) && FeatureSet.Contains(Features[1].Read()) &&
                   FeatureSet.Contains(Features[2].Read()) && FeatureSet.Contains(Features[3].Read()) &&
                   FeatureSet.Contains(Features[4].Read()) && FeatureSet.Contains(Features[6].Read()) &&
                   FeatureSet.Contains(Features[7].Read()) && FeatureSet.Contains(Features[8].Read()) &&
                   FeatureSet.Contains(Features[9].Read()) && FeatureSet.Contains(Features[10].Read()) &&
                   FeatureSet.Contains(Features[11].Read()) && FeatureSet.Contains(Features[13].Read()) &&
                   FeatureSet.Contains(Features[14].Read());
        }

        public bool Aeseed
        {
            get
            {
                return (Level == 9 && HasEsb());
            }
        }

        public bool Ened
        {
            get
            {
                return (Level == 10 && HasEsb());
            }
        }

        /// <summary>
        /// Unlike Ened, this needs Features[10] to be absent, so at Level 10 Ped and Ened can never
        /// both hold. It also checks a smaller subset: indexes 0 to 4 and 11.
        /// </summary>
        public bool Ped
        {
            get
            {
                return Level == 10 && FeatureSet.Contains(Features[0].Read()) && FeatureSet.Contains(Features[1].Read()) &&
                   FeatureSet.Contains(Features[2].Read()) && FeatureSet.Contains(Features[3].Read()) &&
                   FeatureSet.Contains(Features[4].Read()) && !FeatureSet.Contains(Features[10].Read()) &&
                   FeatureSet.Contains(Features[11].Read());
            }
        }

        public bool Sed
        {
            get
            {
                return Level == 8 && FeatureSet.Contains(Features[1].Read()) && FeatureSet.Contains(Features[2].Read()) && FeatureSet.Contains(Features[3].Read());
            }
        }

        /// <summary>
        /// Narrower than Bed, which only needs Features[1]. Init tests Bedp before Bed so that the
        /// narrower label wins when both hold.
        /// </summary>
        public bool Bedp
        {
            get
            {
                return Level == 5 && FeatureSet.Contains(Features[1].Read()) && !FeatureSet.Contains(Features[2].Read()) && FeatureSet.Contains(Features[3].Read());
            }
        }

        public bool Bed
        {
            get
            {
                return Level == 5 && FeatureSet.Contains(Features[1].Read());
            }
        }

        /// <summary>
        /// Holds for every Level Init can produce except -2, since -1 is the fallback and every
        /// other value in Levels is at least 1.
        /// </summary>
        public bool Niedu { get { return Level >= -1; } }

        /// <summary>
        /// Init sets Level to -1 only as its fallback, when no Levels key passes JobExists.
        /// </summary>
        public bool Nied
        {
            get { return Level == -1; }
        }

        public bool Red
        {
            get { return Level == -2; }
        }

        private void Init()
        {
            // When Levels[6] passes, the ordered scan and the Features probe are skipped entirely.
            if (RSIFTA.Inst.JobExists(Levels[6].Key.Read()))
            {
                Level = Levels[6].Value;
                // Levels[7] carries the same Level value as Levels[6], so this step changes only
                // FeatureSet, which then holds just that one key value.
                if (RSIFTA.Inst.JobExists(Levels[7].Key.Read()))
                {
                    Level = Levels[7].Value;
                    FeatureSet = new[] { Levels[7].Key.Read() };
                }
            }
            else
            {
                // Fallback kept when no key passes; it makes Nied true.
                Level = -1;
                // Example: if the keys of entries 1 and 3 both pass, the scan stops at entry 1 and
                // Level becomes 9, not 5.
                foreach (var kvp in Levels)
                {
                    if (RSIFTA.Inst.JobExists(kvp.Key.Read()))
                    {
                        Level = kvp.Value;
                        break;
                    }
                }
                // Each Features value goes through Read() and is kept only if JobExists accepts
                // it; the result keeps the array order.
                FeatureSet = Features.Select(c => c.Read()).Where(RSIFTA.Inst.JobExists).ToArray();
            }
            // The first check that holds sets Label, in this fixed order. Reordering the checks
            // changes the result where they overlap, as Bedp and Bed do.
            if (Mded)
            {
                Label = Labels[6].Read();
                return;
            }
            if (Ded)
            {
                Label = Labels[10].Read();
                return;
            }
            if (Bped)
            {
                // Level 12 yields an empty Label rather than a table entry.
                Label = "";
                return;
            }
            if (Aeseed)
            {
                Label = Labels[5].Read();
                return;
            }
            if (Ened)
            {
                Label = Labels[4].Read();
                return;
            }
            if (Ped)
            {
                Label = Labels[3].Read();
                return;
            }
            if (Sed)
            {
                Label = Labels[2].Read();
                return;
            }
            if (Bedp)
            {
                Label = Labels[1].Read();
                return;
            }
            if (Bed)
            {
                Label = Labels[0].Read();
                return;
            }
            if (Nied)
            {
                Label = Labels[8].Read();
                return;
            }
            // When no check matches, for example at Level 1, or at Level 10 without the required
            // features, Label stays null.
            if (Red)
                Label = Labels[7].Read();
        }
    }
}
