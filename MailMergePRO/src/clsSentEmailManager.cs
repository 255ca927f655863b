using System;
using System.IO;
using System.Xml;
using System.Collections;
using System.Windows.Forms;

namespace MailMergePRO
{
	public class clsSentEmailManager
	{
				//Reads the last accessed xml file into a hashtable
       public static Hashtable OldLogHash = new Hashtable();
		/// <summary>
		/// Returns false on any load failure, leaving the hash cleared or partly filled.
		/// </summary>
		public static bool LoadOldLogIntoHash(string filename)
		{
            try
            {
                // Clear Hash
                OldLogHash.Clear();
                // XML File Path
                XmlTextReader xmltxtreader = new XmlTextReader(filename);
                xmltxtreader.XmlResolver = null;
                xmltxtreader.WhitespaceHandling = WhitespaceHandling.None;
                // Doc
                XmlDocument xmldoc = new XmlDocument();
                try
                {
                    xmldoc.Load(xmltxtreader);
                }
                finally
                {
                    xmltxtreader.Close();
                }

                // Document Element
                XmlNode xmlnode = xmldoc.DocumentElement;

                if (xmlnode.HasChildNodes)
                {
                    for (int i = 0; i <= xmlnode.ChildNodes.Count - 1; i++)
                    {
                        // Add XML node name and innertest to hash 
                        // A failed attempt (Sent="False") was not sent, so a resume mails it again.
                        if (((XmlElement)xmlnode.ChildNodes[i]).GetAttribute("Sent") != "False")
                            OldLogHash.Add(i, xmlnode.ChildNodes[i].InnerText);
                    }
                }
                return true;
            }
            catch (Exception ex) 
            {
                Console.WriteLine(ex.Message);
                return false;
            }
		}
		
		//Validates the xml log into the hashtable
        public static bool HasBeenSent(string strEmailAddress)
        {
            bool result = false;
            // ContainsValue scans every entry, so each check costs time in proportion to the log
            // size; the match is exact and case-sensitive.
            if (OldLogHash.ContainsValue(strEmailAddress))
            {
                result = true;
            }
            return result;
        }

	}

}
