using System;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// atribut, ktera urci jaky ma sablona typ nastaveni.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class StageSetupInfoAttribute : System.Attribute
    {
        /// <summary>
        /// urci, ktery typ nastaveni sablony muze byt pouzit.
        /// </summary>
        private Type stageSetupType;

        /// <summary>
        /// vraci nebo nastavuje typ nastaveni sablony.
        /// </summary>
        public Type StageSetupType
        {
            get { return stageSetupType; }
            set { stageSetupType = value; }
        }

        /// <summary>
        /// konstruktor
        /// </summary>
        /// <param name="stageSetupType">typ nastaveni sablony</param>
        public StageSetupInfoAttribute(Type stageSetupType)
        {
            // The setup type a release class uses, read from the class attribute.
            this.stageSetupType = stageSetupType;
        }

    }
}
