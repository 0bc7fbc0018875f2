using System;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// atribut, ktera urci jaky ovladaci prvek nastaveni sablona pouziva.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class StageSetupControlInfoAttribute : System.Attribute
    {
        /// <summary>
        /// urci, ktery typ ovladaciho prvku nastaveni sablony muze byt pouzit.
        /// </summary>
        private Type stageSetupUserControlType;

        /// <summary>
        /// vraci nebo nastavuje typ ovladaciho prvku nastaveni sablony.
        /// </summary>
        public Type StageSetupUserControlType
        {
            get { return stageSetupUserControlType; }
            set { stageSetupUserControlType = value; }
        }

        /// <summary>
        /// konstruktor
        /// </summary>
        /// <param name="stageSetupUserControlType">typ ovladaciho prvku nastaveni sablony</param>
        public StageSetupControlInfoAttribute(Type stageSetupUserControlType)
        {
            // The setup control type for a setup class, read from the class attribute.
            this.stageSetupUserControlType = stageSetupUserControlType;
        }

    }
}
