/*
 * Finds the scanner implementations by reflection over the running assembly, so any concrete IScan
 * class there is returned without registration.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Reflection;

namespace SyraLia.Skenovna2
{
    public class ScanUtils
    {
        public IList<Type> ReadScans()
        {
            IList<Type> scans = new List<Type>();
            Type[] types = Assembly.GetExecutingAssembly().GetTypes();
            Type interfaceType = typeof (IScan);
            
            foreach(Type type in types)
            {
                // Interfaces and abstract classes are skipped, and the result keeps the order that
                // GetTypes returns.
                if ((!type.IsAbstract) && (interfaceType.IsAssignableFrom(type)) && (type != interfaceType))
                {
                    scans.Add(type);
                }
            }

            return scans;
        }

    }
}
