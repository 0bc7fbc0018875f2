/*
 * Scans the executing assembly by reflection and sorts the names of release types into an
 * interactive and a non-interactive list. ReadReleases fills both lists in one pass, and each
 * property calls it lazily on first use, so reading either property fills both. Calling
 * ReadReleases again discards both lists and rebuilds them.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// trida, ktera obsahuje metody a vlastnosti pro nacitani sablon.
    /// </summary>
    public class ReleaseUtils
    {
        #region Properties

        /// <summary>
        /// kolekce interaktivnich sablon.
        /// </summary>
        private IList<string> interactiveReleases;

        /// <summary>
        /// kolekce neinteraktivnich sablon.
        /// </summary>
        private IList<string> nonInteractiveReleases;

        /// <summary>
        ///  vraci kolekci interaktivnich sablon.
        /// </summary>
        public IList<string> InteractiveReleases
        {
            get
            {
                if (this.interactiveReleases == null)
                {
                    ReadReleases();
                }
                return this.interactiveReleases;
            }
        }

        /// <summary>
        ///  vraci kolekci neinteraktivnich sablon.
        /// </summary>
        public IList<string> NoninteractiveReleases
        {
            get
            {
                if (this.nonInteractiveReleases == null)
                {
                    ReadReleases();
                }
                return this.nonInteractiveReleases;
            }
        }

        #endregion

        /// <summary>
        /// nacita sablony z asembly.
        /// </summary>
        /// <returns>kolekci interaktivnich sablon.</returns>
        public IList<string> ReadReleases()
        {
            this.interactiveReleases = new List<string>();
            this.nonInteractiveReleases = new List<string>();

            IList<string> allStages = new List<string>();

            // Only types compiled into this assembly are scanned; release classes in other
            // assemblies never appear.
            Type[] dllTypes = Assembly.GetExecutingAssembly().GetTypes();

            Type interactiveType = typeof(IReleaseInteractive);
            Type nonInteractiveType = typeof(IReleaseNonInteractive);

            foreach (Type type in dllTypes)
            {
                if (!type.IsAbstract)
                {
                    if (interactiveType.IsAssignableFrom(type) || nonInteractiveType.IsAssignableFrom(type))
                    {
                        if (type != interactiveType && type != nonInteractiveType)
                            allStages.Add(type.Name);
                    }
                }

                // A type is listed when its direct base type exposes an interface with the simple
                // name of IReleaseInteractive; the derived type then reports the same interface,
                // so the Equals test holds. Abstract types are not filtered out here, and a class
                // that implements the interface while its base does not is not listed.
                if (type.BaseType != null && type.BaseType.GetInterface(interactiveType.Name) != null && (type.BaseType.GetInterface(interactiveType.Name).Equals(type.GetInterface(interactiveType.Name))))
                {
                    this.interactiveReleases.Add(type.Name);
                }

                // The same rule applies for IReleaseNonInteractive, so a type whose base exposes
                // both interfaces lands in both lists.
                if (type.BaseType != null && type.BaseType.GetInterface(nonInteractiveType.Name) != null && (type.BaseType.GetInterface(nonInteractiveType.Name).Equals(type.GetInterface(nonInteractiveType.Name))))
                {
                    this.nonInteractiveReleases.Add(type.Name);
                }
            }

            return this.interactiveReleases;
        }
    }
}
