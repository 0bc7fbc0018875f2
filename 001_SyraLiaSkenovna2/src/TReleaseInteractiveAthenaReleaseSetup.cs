/*
 * Holds the connection path, application name and size limit for the application releases as
 * strings, loading them from child elements of a setup node and writing them back. SaveSetup
 * replaces an existing child of the same name rather than appending, so saving repeatedly into one
 * node keeps a single element per value.
 */
using System.Xml;
using System.Windows.Forms;
using static SyraLia.Logging;

namespace SyraLia.Skenovna2
{
    [StageSetupControlInfo(typeof(SyraLia.Skenovna2.Settings.ucReleaseAthenaSetup))]
    public class TReleaseInteractiveAthenaReleaseSetup : IReleaseSetup
    {
        #region Properties

        private string rozcestnik;
        private string aplikace;
        private string velikost;

        public string Rozcestnik
        {
            get { return rozcestnik; }
            set { rozcestnik = value; }
        }

        public string Aplikace
        {
            get { return aplikace; }
            set { aplikace = value; }
        }

        public string Velikost
        {
            get { return velikost; }
             set { velikost = value; }
        }
        #endregion

        public void InitSetup(System.Xml.XmlNode node)
        {
            // All three child elements must be present; SelectSingleNode returns null for a
            // missing one, and InnerText then throws.
            rozcestnik = node.SelectSingleNode("rozcestnik").InnerText;
            aplikace = node.SelectSingleNode("aplikace").InnerText;
            // Kept as text; the Upload release parses it as a number of bytes when it checks the
            // file size.
            velikost = node.SelectSingleNode("velikost").InnerText;
        }

        public void SaveSetup(System.Xml.XmlDocument xDoc, System.Xml.XmlNode node)
        {
            SaveNode("rozcestnik", this.Rozcestnik, node, xDoc);
            SaveNode("aplikace", this.Aplikace, node, xDoc);
            SaveNode("velikost", this.Velikost, node, xDoc);
        }

        private void SaveNode(string nodeName, string text, XmlNode node, XmlDocument xDoc)
        {
            XmlNode oldNode = null;
            XmlNode newNode = ConfigManager.CreateSingleElement(nodeName, text, xDoc);
            oldNode = node.SelectSingleNode(nodeName);

            if (oldNode != null)
            {
                node.ReplaceChild(newNode, oldNode);
            }
            else
            {
                node.AppendChild(newNode);
            }
        }
    }
}
