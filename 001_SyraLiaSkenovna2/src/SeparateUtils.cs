/*
 * Lists separator classes of the running assembly by reflection. It caches, as
 * InteractiveSeparates, the names of those whose direct base type also implements ISeparate.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace SyraLia.Skenovna2
{
    public class SeparateUtils
    {
        private IList<string> interactiveSeparates;
        
        public IList<string> InteractiveSeparates
        {
            get
            {
                // The first read fills the cache. Later reads return the same list until
                // ReadSeparates is called again, which replaces it.
                if (interactiveSeparates == null)
                {
                    this.ReadSeparates();
                }

                return interactiveSeparates;
            }
        }

        public IList<string> ReadSeparates()
        {
            interactiveSeparates = new List<string>();
            
            IList<string> names = new List<string>();
            Type[] types = Assembly.GetExecutingAssembly().GetTypes();
            Type interfaceType = typeof(ISeparate);
            
            foreach (Type type in types)
            {
                if ((!type.IsAbstract) && (interfaceType.IsAssignableFrom(type)) && (type != interfaceType))
                {
                    names.Add(type.Name);
                }
                // A type is taken when its base type carries ISeparate too. Subclasses of
                // TSeparateBase therefore qualify, while TSeparateBase itself, whose base is
                // object, does not.
                if (type.BaseType != null)
                {
                    if( (type.BaseType.GetInterface(interfaceType.Name) != null)
                        && (type.BaseType.GetInterface(interfaceType.Name).Equals(type.GetInterface(interfaceType.Name))))
                    {
                        interactiveSeparates.Add(type.Name);
                    }
                }
            }
            
            return interactiveSeparates;
        }
    }
}
