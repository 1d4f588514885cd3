using System;
using System.Collections.Generic;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// The distances of the simulation model, which routes between stations can follow.
    /// </summary>
    public static class BCDistance
    {
        /// <summary>
        /// IDs of the model's distances from station fromStation to station toStation.
        /// </summary>
        public static List<string> GetDistanceConnectorNameList(string fromStation, string toStation)
        {
            List<string> names = new List<string>();
            foreach (ISimanObject distance in ArenaServiceProvider.Instance.GetSimanObjectsList(SimanObjectSpace.DistancesList))
            {
                string begin = BCNetwork.GetValueFromXml(distance.GetPropertyValueByName("Beginning Station ID"));
                string end = BCNetwork.GetValueFromXml(distance.GetPropertyValueByName("Ending Station ID"));
                if (string.Equals(begin, fromStation, StringComparison.OrdinalIgnoreCase) &&
                    string.Equals(end, toStation, StringComparison.OrdinalIgnoreCase))
                    names.Add(distance.Id);
            }
            return names;
        }
    }
}
