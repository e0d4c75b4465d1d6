using System;
using System.Text;
using System.Xml;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Writes the StruxureWare import file: an ObjectSet of nested OI objects (folders, objects,
    /// schedule parts) holding PI properties, each a value or a Reference to another object.
    /// Element slots: [0] name, [1] display name, [2] value, [3] "1" when the value is unset,
    /// [8] "-12" when the value is a reference, [9] unit.
    /// </summary>
    public class NW8000XmlWriter : IDisposable
    {
        private const string UseReference = "-12";

        private XmlWriter writer;

        /// <summary>
        /// Creates the file.
        /// </summary>
        public bool CreateFile(string fileName)
        {
            this.writer = XmlWriter.Create(fileName, new XmlWriterSettings { Indent = true, Encoding = new UTF8Encoding(false) });
            this.writer.WriteStartDocument();
            return true;
        }

        /// <summary>
        /// Opens the object set and the interface object of this TORRIDOR.
        /// </summary>
        public void TORRIDORHeader(string interfaceName, int torridor)
        {
            this.writer.WriteStartElement("ObjectSet");
            this.writer.WriteAttributeString("Version", "1.3");
            this.writer.WriteAttributeString("Note", "TypesFirst");
            this.writer.WriteStartElement("ExportedObjects");
            this.OpenObject("nw8000.Interface", interfaceName, string.Format("TORRIDOR {0}", torridor));
        }

        /// <summary>
        /// Opens the TORRIDOR object named after the site.
        /// </summary>
        public void CreateTorridorName(NW8000HeaderInformation header)
        {
            this.OpenObject("nw8000.Torridor", string.Format("TORRIDOR{0:D2}", header.GetTORRIDOR), header.gUserInformation);
        }

        /// <summary>
        /// Opens the Application folder.
        /// </summary>
        public void CreateBaseFolders(int level)
        {
            this.OpenObject("system.base.Folder", "Application", null);
        }

        /// <summary>
        /// Opens a folder.
        /// </summary>
        public void CreateFolderObject(string name)
        {
            this.OpenObject("system.base.Folder", name, null);
        }

        /// <summary>
        /// Closes a folder.
        /// </summary>
        public void CloseFolderObject()
        {
            this.writer.WriteEndElement();
        }

        /// <summary>
        /// Opens a block object: {type, name, link}.
        /// </summary>
        public void CreatePropertyGroup(string[] values, int level)
        {
            this.OpenObject("nw8000." + values[0], values[1], null);
        }

        /// <summary>
        /// Closes a block object.
        /// </summary>
        public void ClosePropertyGroup()
        {
            this.writer.WriteEndElement();
        }

        /// <summary>
        /// Opens an object: {type, name, description, icon}.
        /// </summary>
        public void CreateObject(string[] values)
        {
            this.OpenObject("nw8000." + values[0], values[1], values[2]);
        }

        /// <summary>
        /// Opens an object: {TYPE, NAME, DESCR, icon, flags}.
        /// </summary>
        public void CreateObjectWithOIAttribute(params string[] values)
        {
            this.CreateObjectWithOIAttribute(values, false);
        }

        /// <summary>
        /// Opens an object: {TYPE, NAME, DESCR, icon, flags}; a property object when asked.
        /// </summary>
        public void CreateObjectWithOIAttribute(string[] values, bool property)
        {
            this.OpenObject(values[0], values[1], values[2]);
            if (values.Length > 4 && !string.IsNullOrEmpty(values[4]))
            {
                this.writer.WriteAttributeString("flags", values[4]);
            }
        }

        /// <summary>
        /// Writes one property.
        /// </summary>
        public void CreateElements(string[] items, bool isInput)
        {
            this.writer.WriteStartElement("PI");
            this.writer.WriteAttributeString("Name", items[0]);
            string value = items.Length > 2 ? items[2] : null;
            bool unset = items.Length > 3 && items[3] == "1";
            if (items.Length > 9 && !string.IsNullOrEmpty(items[9]))
            {
                this.writer.WriteAttributeString("Unit", items[9]);
            }

            if (items.Length > 8 && items[8] == UseReference && !unset && !string.IsNullOrEmpty(value))
            {
                this.writer.WriteStartElement("Reference");
                this.writer.WriteAttributeString("Object", value);
                this.writer.WriteEndElement();
            }
            else if (!unset && value != null)
            {
                this.writer.WriteAttributeString("Value", value);
            }

            this.writer.WriteEndElement();
        }

        /// <summary>
        /// Closes an object.
        /// </summary>
        public void CloseObject()
        {
            this.writer.WriteEndElement();
        }

        /// <summary>
        /// Closes what is open and the file.
        /// </summary>
        public void CloseFile()
        {
            this.writer.WriteEndDocument();
            this.writer.Close();
        }

        /// <inheritdoc />
        public void Dispose()
        {
            this.writer?.Dispose();
        }

        private void OpenObject(string type, string name, string description)
        {
            this.writer.WriteStartElement("OI");
            this.writer.WriteAttributeString("NAME", name);
            this.writer.WriteAttributeString("TYPE", type);
            if (!string.IsNullOrEmpty(description))
            {
                this.writer.WriteAttributeString("DESCR", description);
            }
        }
    }
}
