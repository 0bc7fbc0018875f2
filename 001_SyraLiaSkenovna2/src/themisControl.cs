/*
 * Plain holder for a named control's type name and title, with a free tag object.
 */
namespace SyraLia.Skenovna2
{
    //===============================================================================================
    // Typ  : themisControl
    // Stav : Pouzito
    // Info : * Created in 06.12.2005
    //===============================================================================================
    class themisControl
    {
        public string name;
        public string controlType;
        public string title;
        /// <summary>
        /// The constructor fills all fields but tag, which stays null until assigned.
        /// </summary>
        public object tag;

        public themisControl(string name, string controlType, string title)
        {
            this.name = name;
            this.controlType = controlType;
            this.title = title;
        }

    }
}
