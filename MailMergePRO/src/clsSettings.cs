using System;
using System.IO;
using System.Xml;
using System.Collections;
using System.Web.Mail;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.Data.OleDb;

namespace MailMergePRO
{
	public class clsSettings
	{


		//Settings read from the xml configuration file
		public static Hashtable SettingsHash = new Hashtable();
		
		
		//Loads the xml into a hashtable
		public static void loadSettingsIntoHash(string strXmlSettingsPath)
		{
			try
			{	
				// Clear Hash
				SettingsHash.Clear();
		
				// XML File Path
				XmlTextReader xmltxtreader = new XmlTextReader(strXmlSettingsPath);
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
					// Each child element of the root becomes one key; a duplicate element name
					// makes Add throw, and loading stops there with the message below.
					for (int i=0;i<=xmlnode.ChildNodes.Count -1;i++)
					{
						// Add XML node name and innertest to hash 
						SettingsHash.Add(xmlnode.ChildNodes[i].Name,xmlnode.ChildNodes[i].InnerText);		
					}
				}
			}
            catch (Exception ex)
			{
				Console.WriteLine (ex.Message); 
				// The pages read every setting from the hash, so the user is told it is incomplete.
				MessageBox.Show(ex.Message, "Error on loading xml", MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}
		//Read from hashtable
		public static string GetHashValue(String strkey)
		{
			// Throws on a key not present in the settings file, since the indexer returns null.
			return SettingsHash[strkey].ToString();
		}

		//check Field against the db table
		public static string checkFieldsAgainstDB (bool boolHtmlFormat,string strHeader,string strBody,string strFooter)
		{
			string result = "0";
			string strBodyText = GetBodyText (boolHtmlFormat,strHeader,strBody,strFooter);
			string fieldsNotSplited = string.Empty;
			// Look for all fiels names in the format «MyFieldNAme»
			MatchCollection fields = Regex.Matches(strBodyText,@"«.+?»");
			// Add all matches into a comma delimited strng
			foreach (Match match in fields)
			{	
				// Add to to fields string, do not add already added fields
				if ((fieldsNotSplited.IndexOf(match.ToString())) == -1)
				{
					fieldsNotSplited = fieldsNotSplited + "," + match.ToString(); 
				}

			}

			
			if (fieldsNotSplited == "" || fieldsNotSplited==null)
			{
				fieldsNotSplited = "";
			}
			else
			{
				// Drops the leading comma added before the first field, e.g. ",«A»,«B»" becomes
				// "«A»,«B»".
				fieldsNotSplited=fieldsNotSplited.Substring(1,fieldsNotSplited.Length-1);
			}
				String fields2 = fieldsNotSplited.Replace("«","").Replace("»","");

				string strSQL = string.Empty;
				// Selecting the fields from one row makes the database reject the query when a
				// template field is not a column, and that error text is returned.
				strSQL = "SELECT TOP 1 " + fields2  + " FROM " + GetHashValue("EmailTableName"); 
				string strDB = GetHashValue("EmailDatabase"); 

			// The connection string must contain "jet" or "sql" past its first character; a match
			// at index 0 is not counted.
			if (strDB.ToLower().IndexOf("jet")>0)
			{
				// Create an OLE DB connection
				OleDbConnection myConnection= new OleDbConnection();
				myConnection.ConnectionString = strDB;
				myConnection.Open();

				// Return codes: "1" fields found, "0" no fields in the templates, otherwise the
				// database error message or "Logic Error".
				if (fieldsNotSplited!="") // If Fields are present check if they are present on db
				{

					OleDbCommand myCommand = new OleDbCommand(strSQL, myConnection);
				
					try
					{
						myCommand.ExecuteScalar();
						myConnection.Close();
						
						result = "1";
						return result;

					}
					catch (Exception ex)
					{
						myConnection.Close();
						result=ex.Message;
						return result;
					}
				}
				else  // No Fields
				{
					myConnection.Close();
					return result;
				}

			}
			else if (strDB.ToLower().IndexOf("sql")>0)
			{
				// Create an SQLServer PRO connection 
				System.Data.SqlClient.SqlConnection myConnection= new System.Data.SqlClient.SqlConnection();
				// SqlConnection does not accept the OLE DB Provider keyword, so it is stripped
				// from the stored string.
				myConnection.ConnectionString = strDB.Replace("Provider=SQLOLEDB.1;","");
				myConnection.Open();

				if (fieldsNotSplited!="") // If Fields are present check if they are present on db
				{

					System.Data.SqlClient.SqlCommand  myCommand = new System.Data.SqlClient.SqlCommand(strSQL, myConnection);
				
					try
					{
						myCommand.ExecuteScalar();
						myConnection.Close();
						result = "1";
						return result;

					}
					catch (Exception ex)
					{
						myConnection.Close();
						result=ex.Message;
						return result;
					}


				}
				else
				{
					myConnection.Close();
					return result;
				}

			}
			else
			{
				return "Logic Error";
			}
		}
	
		public static string countRecords ()
		{
			string result = string.Empty;
			string sql = string.Empty;

			
			// Any value other than "false" counts the whole table; "false" means a custom query is
			// used instead.
			if (GetHashValue("SelectTable").ToLower() != "false")

			{
				sql = "SELECT Count(*) FROM " + GetHashValue("EmailTableName");
			}
			else

			{				
				sql = GetHashValue("SQL"); 
				// The count keeps everything from the first uppercase "FROM" on, e.g. "SELECT a,b
				// FROM T WHERE x=1" becomes "SELECT COUNT(*) FROM T WHERE x=1"; no uppercase FROM
				// makes Substring throw.
				int i = sql.IndexOf("FROM");//Remove extra select data
				sql = sql.Substring(i,sql.Length-i);
				sql = "SELECT COUNT(*) " + sql;
			}

			string strDB = GetHashValue("EmailDatabase"); 
			
			// Anything without "sql" goes through OLE DB; "sql" at index 0 matches neither branch
			// and returns an empty string.
			if (strDB.ToLower().IndexOf("sql") == -1)
			{
				OleDbConnection myConnection= new OleDbConnection();
				myConnection.ConnectionString = strDB;
				myConnection.Open();

				OleDbCommand myCommand = new OleDbCommand(sql, myConnection);
				try
				{
					result=myCommand.ExecuteScalar().ToString();
				}
				finally
				{
					myConnection.Close();
				}
			}
			else if (strDB.ToLower().IndexOf("sql") > 0)
			{
				System.Data.SqlClient.SqlConnection myConnection= new System.Data.SqlClient.SqlConnection();
				myConnection.ConnectionString = strDB.Replace("Provider=SQLOLEDB.1;","");
				myConnection.Open();

				System.Data.SqlClient.SqlCommand myCommand = new System.Data.SqlClient.SqlCommand(sql, myConnection);
				
				try
				{
					result=myCommand.ExecuteScalar().ToString();
				}
				finally
				{
					myConnection.Close();
				}
			}

			return result;
		
		}
	
		// Returns the full email body with header and footer

		public static string GetBodyText (bool boolHtmlFormat,string strHeader,string strBody,string strFooter)

		{
			string result = string.Empty;

			// If html format used and user hasn't used html ur the fields and user has used \r\n then replace with <br> 
			if  (boolHtmlFormat) //If Htmlformat used
			{
				// Plain-text parts in an HTML mail get their line breaks as <br>; any "<" or ">"
				// marks the part as already HTML and leaves it unchanged.
				if (strHeader!=null && strHeader.IndexOf("<") == -1 && strHeader.IndexOf(">") == -1)
				{
					strHeader= strHeader.Replace("\r\n","<br>");
				}
				if (strBody!=null && strBody.IndexOf("<") == -1 && strBody.IndexOf(">") == -1)
				{
					strBody= strBody.Replace("\r\n","<br>");
				}
				if (strFooter!=null && strFooter.IndexOf("<") == -1 && strFooter.IndexOf(">") == -1)
				{
					strFooter= strFooter.Replace("\r\n","<br>");
				}
			}
			
			string EnterString = string.Empty;
			if (boolHtmlFormat) // If HTML format then use html formating
			{
				EnterString = "<br>";
			}
			else // use new line character
			{
				EnterString = "\r\n";
			}

			// Format header, body and footer into one string
			if (strHeader!=null && strHeader!="") // If Header is not empty then use new line
			{
				strHeader = strHeader + EnterString;
			} 

			// The separator before the footer is only added when both body and footer are
			// non-empty, so no blank line trails or leads.
			if (strBody!=null && strBody!="" && strFooter!=null && strFooter!="") // If body is not empty and footer is not empty then use new line
			{
				strBody = strBody + EnterString;
			} 

			return strHeader + strBody + strFooter;
		
		}

		// Updates Xml setting file
		public static string UpdateSettingsIntoXML (string AttributePath,string strValue,string strXMLPath)
		{
			string result = string.Empty;

			// Load File
			try
			{
				XmlTextReader xmltxtreader = new XmlTextReader(strXMLPath);
				xmltxtreader.XmlResolver = null;
				xmltxtreader.WhitespaceHandling = WhitespaceHandling.None;
				XmlDocument xmldocument = new XmlDocument(); 
				xmldocument.Load(xmltxtreader);
				xmltxtreader.Close();

				// Get XML Nodes
				XmlNode xmlnode=xmldocument.FirstChild;
				// Skips the xml declaration, so the file must start with one for the second node
				// to be the root element.
				xmlnode = xmlnode.NextSibling;
				XmlNode BaseNode = xmlnode;
				
				xmlnode = xmlnode.FirstChild;
				// Get setting name
				for (;(xmlnode!=null && xmlnode.Name.ToLower() != AttributePath.ToLower());xmlnode=xmlnode.NextSibling)
				{
				}
				if (xmlnode==null)
				{
					XmlElement NewNode=xmldocument.CreateElement(AttributePath);
					BaseNode.AppendChild(NewNode);
					xmlnode=BaseNode.LastChild;
				}
				// Remove old 

				SettingsHash.Remove(xmlnode.Name);


				xmlnode.InnerText=strValue;
				xmldocument.Save(strXMLPath);

				// Add Node value
				SettingsHash.Add(xmlnode.Name,strValue);

			}	
			catch (Exception ex)
			{
				result = ex.Message;
			}

			return result;
		}

		// Returns a list of emails from xml
		public static ArrayList ReadEmailFromXML(string strPath)
		{
			ArrayList arrLst = new ArrayList();
			
			// Set Document
			XmlTextReader objReader = new XmlTextReader(strPath);
			objReader.XmlResolver = null;
			objReader.WhitespaceHandling = WhitespaceHandling.None;
			XmlDocument objDoc = new XmlDocument();

			try
			{
				// A failed load is passed on to the caller with its own message, after the file is
				// closed.
				objDoc.Load(objReader);
			}
			catch
			{
				objReader.Close();
				throw;
			}
			objReader.Close();
			
			// Get XML Child Nodes
			XmlNode xmlnode=objDoc.DocumentElement;
			if (xmlnode.HasChildNodes)
			{
				for (int i=0;i<=xmlnode.ChildNodes.Count -1;i++)
				{
					// Add XML node name and innertest to array
					arrLst.Add(xmlnode.ChildNodes.Item(i).InnerText);
				}
			}

			return arrLst;
			
		}


	}
}
