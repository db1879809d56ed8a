using System;
using System.Collections;

namespace GartaNia.Workflow.ActivitiesV2
{
    [Serializable]
    public class PropertiesContainer
    {
        public Hashtable Propertis { get; set; }

        public PropertiesContainer()
        {
            Propertis = new Hashtable();
        }

        public string SerializeProperties()
        {
            string toReturn = String.Empty;
            foreach (object key in Propertis.Keys)
            {
                toReturn += key.ToString() + ",";
            }
            if (!String.IsNullOrEmpty(toReturn))
            {
                toReturn = toReturn.Substring(0, toReturn.Length - 1);
            }

            return toReturn;
        }

        public void DeserializeProperties(string properties)
        {
            if (!String.IsNullOrEmpty(properties))
            {
                var keys = properties.Split(',');
                foreach (var key in keys)
                {
                    if (!Propertis.ContainsKey(key))
                    {
                        Propertis.Add(key, string.Empty);
                    }
                }
            }
        }
    }
}
