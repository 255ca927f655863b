using System;
using System.IO;
using System.Web.Mail;
using System.Windows.Forms;


namespace MailMergePRO
{
	public class clsMailMergeFunctions
	{
		// Product Name
		public const string strProductName = "CYVETO Email Merge PRO!";
		public const string PRODUCTNAME = "CYVETO Email Merge PRO!";
		public const string strAppName = strProductName;

		// Version
		public const string strVersion = "6.02";
		public const string strDescription = "";

		// Registration url
		public const string strDocoLink =  "http://www.mailmerge.example/EmailMergePRO/";
		public const string strCYVETOProductsLink = "http://www.mailmerge.example/EmailMergePRO/";
	
		// Number of trial uses
		public const int intNoOfTrialUses = 10;

		// Path to xml files
		public const string FROMXMLFILEPATH="\\CYVETOEmailMergePRO_EmailFrom.xml";
		public const string REPLIESSENTTOXMLFILEPATH="\\CYVETOEmailMergePRO_EmailRepliesSentTo.xml";
		public const string SETTINGSXMLFILEPATH="\\CYVETOEmailMergePRO_Settings.xml";
		public const string ERRORLOGPATH="\\CYVETOEmailMergePRO_ErrorLog.xml";

		// Name of folder within  application folder to hold sentlog xml files
		public const string strFolderName ="SentLog";
		
		//Name of folder within the application folder to hold the report
		public const  string strReportFolder ="Report";
		
		//PAth to report template file
		public const string REPORTTEMPLATE="\\EmailProcessResult.htm";

		//Path to xml file to save report
		private static string m_strResumeLog;
		public static string strResumeLog
		{
			set{m_strResumeLog=value;}
			get{return m_strResumeLog;}
		}

		//True if report created, false of report not created
		private static bool m_bReportCreated;
		public static bool bReportCreated
		{
			set{m_bReportCreated=value;}
			get{return m_bReportCreated;}
		}		
		
		//Message Header
		private static string m_sMessageHeader;
		public static string sMessageHeader
		{
			set{m_sMessageHeader=value;}
			get{return m_sMessageHeader;}
		}
		
		//Message body
		private static string m_sMessageBody;
		public static string sMessageBody
		{
			set{m_sMessageBody= value;}
			get{return m_sMessageBody;}
		}
		
		//Message footer
		private static string m_sMessageFooter;
		public static string sMessageFooter
		{
			set{m_sMessageFooter=value;}
			get{return m_sMessageFooter;}
		}
		
		//True if header used else false, true if footer used else false 
		private static bool m_bHeader,m_bFooter;
		public static bool bHeader
		{
			set{m_bHeader=value;}
			get{return m_bHeader;}
		}
		public static bool bFooter
		{
			set{m_bFooter=value;}
			get{return m_bFooter;}
		}
		
		//Stores the total size of attachments, used in validation
		private static string m_slongFileSize;
		
		public static string slongFileSize 
		{
			get{return m_slongFileSize;}
			set{m_slongFileSize=value;}
		}
		
		//True if the database is SQL, false if it isn't
		private static bool m_blSQLDB;
		public static bool blSQLDB 
		{
			get{return m_blSQLDB;}
			set{m_blSQLDB=value;}
		}


		#region Logs
		//Creates folder to save log files
		public static void CreateFolder(String strAppPath)
		{
			//Create directory if it doesn't exist
			DirectoryInfo dinfo = new DirectoryInfo(strAppPath + @"\" + strFolderName);
			//Read only path       
			if(dinfo.Exists == false)
			{
				Directory.CreateDirectory(strAppPath + @"\" + strFolderName); 
			}
		}

		//This function creates the xml log file
		public static string CreateFile(String strAppPath)
		{

			//Create file on current date and time e.g. 2004_7_7_11_11_11.xml
			string path = strAppPath + @"\" + strFolderName + @"\" + DateTime.Now.Year.ToString() + "_" + DateTime.Now.Month.ToString() + "_" + DateTime.Now.Day.ToString() + "_" + DateTime.Now.Hour.ToString() + "_" + DateTime.Now.Minute.ToString() + "_" + DateTime.Now.Second.ToString() + ".xml";
			// CreateNew throws if a file with the same name exists, so two logs started within the
			// same second fail on the second.
			FileStream fs = new FileStream(path,FileMode.CreateNew);
			StreamWriter sw = new StreamWriter(fs); 

			//cretae emailslogger xml
			sw.WriteLine("<?xml version=\"1.0\"?>");
			// Status, TotalCount and Resumed are written in this order; UpdateStatusXML and
			// ReadStatusXML read them by position 0, 1 and 2.
			sw.WriteLine("<SentEmails  Status=\"\" TotalCount=\"\" Resumed=\"\" >");
			sw.WriteLine("</SentEmails>");
			sw.Flush();
			sw.Close();


			return path;
		
		}

		// Returns last accessed file in the sentlog folder
		public static string GetLastAccessedFile(String strAppPath)
		{
			// Get newest
			DateTime nNewest = DateTime.MinValue;
			string lastFileName = string.Empty;

			// Get all filse in search folder
			foreach(String f in Directory.GetFiles(strAppPath + @"\" + strFolderName,"*.xml"))
			{
				FileInfo fi = new FileInfo(f);
				if(fi.LastWriteTime > nNewest)
				{
					nNewest = fi.LastWriteTime;
					lastFileName = fi.Name;	
				}
			}
			return strAppPath + @"\" + strFolderName + @"\"  + lastFileName;

		}
		#endregion
	}
}
