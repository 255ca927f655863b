using System;
using System.Xml;               // .NET Requirement

namespace MailMergePRO
{
	public class clsEmailLogWriter
	{ 
		

		/// <summary>
		/// Appends one entry per mail to the sent log and saves the whole file each time, so a run
		/// stopped midway still records what was sent.
		/// </summary>
		public static string AddSentIntoXML(string AttributePath,string strValue, int intCount,string strXMLPath,bool blSent,string strNotice)
		{

			string result = string.Empty;
			
			// Load File
			try
			{
				XmlTextReader xmltxtreader = new XmlTextReader(strXMLPath);
				xmltxtreader.XmlResolver = null;
				xmltxtreader.WhitespaceHandling = WhitespaceHandling.None;
				XmlDocument xmldocument = new XmlDocument(); 
				try
				{
					xmldocument.Load(xmltxtreader);
				}
				finally
				{
					xmltxtreader.Close();
				}
				
				// Get XML Nodes
				XmlNode xmlnode=xmldocument.FirstChild;
				// Assumes the first node is the xml declaration written by CreateFile; the next
				// sibling is SentEmails.
				xmlnode = xmlnode.NextSibling;
				
				XmlNode BaseNode=xmlnode;


				xmlnode = xmlnode.FirstChild;

				XmlElement NewNode=xmldocument.CreateElement(AttributePath);
				BaseNode.AppendChild(NewNode);
				xmlnode=BaseNode.LastChild;

				// Add Attributes
				// Count
				XmlAttribute xmlCountAttr=xmldocument.CreateAttribute("Count");
				xmlCountAttr.Value = intCount.ToString();
				xmlnode.Attributes.Append(xmlCountAttr);
				// TimeSent
				XmlAttribute xmlTimeSentAttr=xmldocument.CreateAttribute("TimeSent");
				// TimeSent uses the current culture's date format.
				xmlTimeSentAttr.Value = DateTime.Now.ToString();
				xmlnode.Attributes.Append(xmlTimeSentAttr);
				// Sent fail or Sent Success
				XmlAttribute xmlSentAttr=xmldocument.CreateAttribute("Sent");
				xmlSentAttr.Value = blSent.ToString();
				xmlnode.Attributes.Append(xmlSentAttr);

				// Error Notice if any
				if (strNotice != "")
				{
					XmlAttribute xmlErrorAttr=xmldocument.CreateAttribute("Notice");
					xmlErrorAttr.Value = strNotice;
					xmlnode.Attributes.Append(xmlErrorAttr);
				}
				
				// Add Node value
				xmlnode.InnerText=strValue;
				xmldocument.Save(strXMLPath);

			}	
			catch (Exception ex)
			{
				result = ex.Message;
			}

			return result;

		}

		/// <summary>
		/// Returns true only when at least one new node was created for this error; false means
		/// every path part already existed.
		/// </summary>
		public static bool AddErrorIntoXML(string strXmlpath, string strAttribute, string strEmailTo, string strSubject, string strErrorDesc, string strDate) 
		{
			//Return the resaon for success e.g no errors added
			bool result = false;
			
			//Xml attributes
			XmlTextReader xmltxtreader = new XmlTextReader(strXmlpath);
			xmltxtreader.XmlResolver = null;
			xmltxtreader.WhitespaceHandling = WhitespaceHandling.None;
			XmlDocument xmldocument = new XmlDocument(); 
			try
			{
				xmldocument.Load(xmltxtreader);
			}
			finally
			{
				xmltxtreader.Close();
			}

			//Split the paths using /
			String[] AttributePathArr=strErrorDesc.Split(new Char[] {'/'});

			//Set basenode to the start of the xml
			XmlNode xmlnode=xmldocument.FirstChild;
			xmlnode = xmlnode.NextSibling;

			//For the number of paths needed to created
			for(int i=0;i<=AttributePathArr.Length-1;i++) 
			{
				//Remember the current node as the parent
				XmlNode BaseNode=xmlnode;

				//Return to the start of the array
				xmlnode = xmlnode.FirstChild;

				//Get to path name i.e <errortype> tag, but walk along the array
				for (;(xmlnode!=null && xmlnode.InnerText.ToLower() != AttributePathArr[i].ToLower());xmlnode=xmlnode.NextSibling)
				{
				}
        
				if (xmlnode!=null) //If the found the path
				{
					result=false;
				} 
				else //If we haven't found the path
				{
					//Create and add new path node
					XmlElement NewNode=xmldocument.CreateElement(strAttribute);
					BaseNode.AppendChild(NewNode);
					xmlnode = BaseNode.LastChild;
					xmldocument.Save(strXmlpath);
					result=true;
				}
				
			}
			//If this is a new error then we created a node

			//Add a new timestamp
			XmlElement newDateNode=xmldocument.CreateElement("Date");
			
			//Add date node
			XmlNode BaseNode2=xmlnode;
			BaseNode2.AppendChild(newDateNode);
			xmlnode = BaseNode2.LastChild;
			xmlnode.InnerText=strDate;
			xmldocument.Save(strXmlpath);

			//Add the email to node
			XmlElement newEmailNode=xmldocument.CreateElement("EmailTo");
			// Add node
			XmlNode newXmlnode=xmlnode.ParentNode;
			newXmlnode.AppendChild(newEmailNode);
			xmlnode = newXmlnode.LastChild;
			xmlnode.InnerText=strEmailTo;
			xmldocument.Save(strXmlpath);


			//Add the subject node
			XmlElement newSubjectNode=xmldocument.CreateElement("EmailSubject");
			// Add node
			XmlNode newXmlnode2=xmlnode.ParentNode;
			newXmlnode2.AppendChild(newSubjectNode);
			xmlnode = newXmlnode2.LastChild;
			xmlnode.InnerText=strSubject;
			xmldocument.Save(strXmlpath);

			//Add the error desc
			XmlElement newErrorDescNode=xmldocument.CreateElement("ErrorDescription");
			// Add node
			XmlNode newXmlnode3=xmlnode.ParentNode;
			newXmlnode3.AppendChild(newErrorDescNode);
			xmlnode = newXmlnode3.LastChild;
			xmlnode.InnerText=strErrorDesc;
			xmldocument.Save(strXmlpath);


			return result;
		}

		public static string UpdateStatusXML(string strStatusValue, string totalValue, string strResumed, string strXMLPath)
		{
			string result = string.Empty;

			// Load File
			XmlTextReader xmltxtreader = new XmlTextReader(strXMLPath);
			xmltxtreader.XmlResolver = null;
			xmltxtreader.WhitespaceHandling = WhitespaceHandling.None;

			XmlDocument xmldocument = new XmlDocument(); 
			try
			{
				xmldocument.Load(xmltxtreader);
			}
			catch(Exception err)
			{
				// A log that cannot be read is left as it is; the message goes back to the caller.
				Console.WriteLine(err.Message);
				return err.Message;
			}
			finally
			{
				xmltxtreader.Close();
			}
			
				
			// Get Base XML Nodes
			XmlNode xmlnode=xmldocument.FirstChild;
			xmlnode = xmlnode.NextSibling;
				
			try
			{
				// Add Attributes
				// Status Values
				xmlnode.Attributes.Item(0).Value=strStatusValue;

				// Total amount of emails that will be sent.
				xmlnode.Attributes.Item(1).Value=totalValue;
				
				// Resumed
				xmlnode.Attributes.Item(2).Value=strResumed;
				
				xmldocument.Save(strXMLPath);

			}
			catch (Exception ex)
			{
				// Add to XML
				
				XmlNode positionNode=xmldocument.DocumentElement;
				
				// Status Values
				XmlAttribute xmlStatus=xmldocument.CreateAttribute("Status");
				xmlStatus.Value=strStatusValue;
				positionNode.Attributes.Append(xmlStatus);

				// Total amount of emails that will be sent.
				XmlAttribute xmlTotalValue=xmldocument.CreateAttribute("TotalCount");
				xmlTotalValue.Value=totalValue;
				positionNode.Attributes.Append(xmlTotalValue);

				// Resumed
				XmlAttribute xmlResumed=xmldocument.CreateAttribute("Resumed");
				xmlResumed.Value=strResumed;
				positionNode.Attributes.Append(xmlResumed);

				xmldocument.Save(strXMLPath);

				
				result = ex.Message;
				
			} 
			return result;	
		}

		public static string ReadStatusXML(string strXMLPath)
		{
			string result = string.Empty;
			// Load File
			try
			{
				XmlTextReader xmltxtreader = new XmlTextReader(strXMLPath);
				xmltxtreader.XmlResolver = null;
				xmltxtreader.WhitespaceHandling = WhitespaceHandling.None;

				XmlDocument xmldocument = new XmlDocument(); 
				try
				{
					xmldocument.Load(xmltxtreader);
				}
				finally
				{
					xmltxtreader.Close();
				}

				// Get child node
				XmlNode xmlnode=xmldocument.DocumentElement;
				
				try
				{
					// The result is "Status,TotalCount,Count,TimeSent,Resumed"; with no sent
					// entries Count and TimeSent are empty.
					result= xmlnode.Attributes.Item(0).Value + "," + xmlnode.Attributes.Item(1).Value ;			
				}
				catch 
				{
					// A log without status attributes is treated as completed and fixed on disk so
					// later reads take the normal path.
					XmlAttribute xmlStatus=xmldocument.CreateAttribute("Status");
					xmlStatus.Value="Completed";
					xmlnode.Attributes.Append(xmlStatus);

					// Total amount of emails that will be sent.
					XmlAttribute xmlTotalValue=xmldocument.CreateAttribute("TotalCount");
					xmlTotalValue.Value="";
					xmlnode.Attributes.Append(xmlTotalValue);
					// Resumed, read last below
					XmlAttribute xmlResumed=xmldocument.CreateAttribute("Resumed");
					xmlResumed.Value="";
					xmlnode.Attributes.Append(xmlResumed);
					xmldocument.Save(strXMLPath);
					result = "Completed,";
				}
				
				// Get last node - details of last sent
				XmlNode xmlnode2 = xmlnode.LastChild;
				if (xmlnode2 != null)
				{
					result =  result + "," + xmlnode2.Attributes.Item(0).Value;
					result =  result + "," + xmlnode2.Attributes.Item(1).Value;
				}
				else 
				{
					result +=",,";
				}
				// Any failure is only written to the console, so callers get whatever part of the
				// string was built, possibly empty.
				result = result + "," + xmlnode.Attributes.Item(2).Value;
			}
			catch (Exception ex)
			{
				Console.WriteLine (ex.Message); 
			}

			return result;
		}

	}
}
