/*
 * Marks a scanner class with its setup type. ScanConfig.ConstructScanerSetup reads this attribute
 * and invokes that type's parameterless constructor to build the IScanSetup.
 */
using System;

namespace SyraLia.Skenovna2
{
    [AttributeUsage(AttributeTargets.Class)]
    public class StageSetupInfoScaningAttribute : Attribute
    {
        private Type stageSetupType;

        public Type StageSetupType
        {
            get
            {
                return stageSetupType;
            }
            set
            {
                stageSetupType = value;
            }
        }

        public StageSetupInfoScaningAttribute(Type stageSetupType)
        {
            this.stageSetupType = stageSetupType;
        }
    }
}
