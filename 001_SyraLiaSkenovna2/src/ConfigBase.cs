/*
 * Base for configuration items that read a name and key from an XML element's attributes and write
 * themselves back as XML. The protected GetConfigXml creates an element and hands it to the
 * virtual FillConfigXml, which a subclass overrides to add its content.
 */
using System;
using System.Xml;

namespace SyraLia.Skenovna2
{
    public class ConfigBase
    {
        private string name;
        private string key;

        public ConfigBase(ConfigManager ConfigManager, XmlNode node)
        {
            // The cast throws InvalidCastException when node is not an element.
            Name = ((XmlElement)node).GetAttribute("name");
            Key = ((XmlElement)node).GetAttribute("key");
        }

        public ConfigBase()
        {
        }

        //
        // Summary:
        //     Get or set item name
        public string Name { get { return name; } set { name = value; } }

        //
        // Summary:
        //     Get or set item key
        public string Key { get { return key; } set { key = value; } }

        protected virtual void FillConfigXml(XmlDocument doc, XmlElement element)
        {
        }

        protected XmlElement GetConfigXml(XmlDocument doc, string ElementName)
        {
            XmlElement t = doc.CreateElement(ElementName);
            this.FillConfigXml(doc, t);
            return t;
        }

        public virtual XmlElement GetConfigXml(XmlDocument doc)
        {
            throw new System.NotSupportedException();
        }
    }
}
