/*
 * Provides process-wide diagnostic logging through static state: a level plus switches for
 * console, append-to-file and Windows event log output. Each Info, Warning or Error call goes
 * through InternalDump. InternalDump filters by the current level, builds the line by replacing
 * the %T, %V, %N, %M and %S tokens in DumpLogFormat, and sends it to each enabled output.
 * Initialize sets the level and file from a registry key, while the DumpLevel setter also writes a
 * start banner. Event log helpers create, delete and write log sources, and IDumpWriter offers
 * separate console, file and event log writers.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Globalization;

using System.Collections;
using System.Collections.Generic;

using System.Reflection;

using System.Diagnostics;
using Microsoft.Win32;

namespace it.cyberia.util.log
{
	/// <summary>
	/// The levels are ordered so that a higher level also takes the messages of the lower ones;
	/// None turns output off.
	/// </summary>
	public enum DumpLevel {
		None			= 0x00,
		Error			= 0x01,
		Warning			= 0x02,
		Information		= 0x03
	};

	public interface IDumpWriter {
		void WriteLine(string msg, DumpLevel level);
	}

	/// <summary>
	/// Ignores the level and writes every message to standard output.
	/// </summary>
	public class ConsoleDump : IDumpWriter {
		public void WriteLine(string msg, DumpLevel level) {
            Console.WriteLine(msg);
		}
	}

	public class FileDump : IDumpWriter {
		private string m_FileName = null;
		
		public string FileName { get { return m_FileName; } set { m_FileName = value; } }
		
		public FileDump(string filename){
            m_FileName = filename;
		}
		
		/// <summary>
		/// Opens the file in append mode for each line and swallows any I/O failure, so a bad path
		/// silently drops messages.
		/// </summary>
		public void WriteLine(string msg, DumpLevel level){
			try{
				using(StreamWriter sw = new StreamWriter(m_FileName, true)){
					sw.WriteLine(msg);
					sw.Close();
				}
			}
			catch(Exception){}
		}
	}
	
	public class SystemLogDump : IDumpWriter {
		private string m_LogSource = null;
		private string m_LogName = null;
		
		public string LogName { get { return m_LogName; } set { m_LogName = value; } }
		public string LogSource { get { return m_LogSource; } set { m_LogSource = value; } }
		
		public SystemLogDump(string logSource, string logName){
			m_LogSource = logSource;
			m_LogName = logName;
		}
		
		/// <summary>
		/// Anything other than Warning or Error, including Information and None, becomes an
		/// Information entry.
		/// </summary>
		public void WriteLine(string msg, DumpLevel level){
			EventLogEntryType type = EventLogEntryType.Information;
			switch(level){
				case DumpLevel.Warning:	type = EventLogEntryType.Warning;	break;
				case DumpLevel.Error:	type = EventLogEntryType.Error;		break;
			}
			
			Log(msg, type);
		}
		
		/// <summary>
		/// Creates the source in the named log on first use. That step sits outside the try block,
		/// so a failure there reaches the caller.
		/// </summary>
		private void Log(string msg, EventLogEntryType type){
			if(!EventLog.SourceExists(m_LogSource)){
				EventLog.CreateEventSource(m_LogSource, m_LogName);
			}
			try{
			EventLog.WriteEntry(m_LogSource, msg, type);
			}
			catch{}
		}
	}


	public static class Dump {
		private static DumpLevel			m_dumpLevel				= DumpLevel.None;
		private static bool					m_dumpToScreen			= false;
		private static bool					m_dumpToFile			= false;
		private static string				m_dumpFileName			= "c:/dump.txt";
		private static bool					m_dumpToLog			    = false;
		private static string				m_logSource			    = "Application";
		private static string				m_logName				= null;
		/// <summary>
		/// The default timestamp joins the current culture's short date pattern and long time
		/// pattern, captured when the class is first used.
		/// </summary>
		private static string				m_dumpTimestampFormat	= DateTimeFormatInfo.CurrentInfo.ShortDatePattern + " " + DateTimeFormatInfo.CurrentInfo.LongTimePattern;
		private static string				m_dumpLogFormat			= "%T: %S [%M]";
		/// <summary>
		/// A shared scratch table that FormatMessage refills on every call.
		/// </summary>
		private static readonly Dictionary<string, string> m_tblLogFormatCodes = new Dictionary<string, string>();
		

		[Description("Livello di dump")]
		public static DumpLevel DumpLevel { get { return m_dumpLevel; } set { DumpStart(value); } }
		[Description("Abilita il dump")]
		public static bool DumpEnabled { 
			get { return ((m_dumpLevel == DumpLevel.None) ? (false):( true)); } 
			// Enabling picks the most verbose level. Both branches go through the DumpLevel
			// setter, so enabling also writes the start banner.
			set	{ if(value) DumpLevel = DumpLevel.Information; else DumpLevel = DumpLevel.None; }
		}
		[Description("Abilita la scrittura dei dump a video")]
		public static bool DumpToScreen			{ get { return m_dumpToScreen;			} set { m_dumpToScreen			= value; } }
		[Description("Abilita la scrittura dei dump sul file specificato da DumpFileName")]
		public static bool DumpToFile			{ get { return m_dumpToFile;			} set { m_dumpToFile			= value; } }
		[Description("Nome del file in cui viene scritto il dump")]
		public static string DumpFileName		{ get { return m_dumpFileName;			} set { m_dumpFileName			= value; } }
		[Description("Nome dell'applicazione, verrà scritto nel log definito da LogName")]
		public static string LogSource			{ get { return m_logSource;				} set { m_logSource				= value; } }
		[Description("Nome dell'event log utilizzato. Può valere: Application, System oppure il nome di un event log definito dall'utente")]
		public static string LogName			{ get { return m_logName;				} set { m_logName				= value; } }
		[Description("Formato per il timestamp")]
		public static string DumpTimestampFormat{ get { return m_dumpTimestampFormat;	} set { m_dumpTimestampFormat	= value; } }
		[Description("Formato del log (%T=timestamp, %V=Versione, %N=Name, %M=Method")]
		public static string DumpLogFormat		{ get { return m_dumpLogFormat;			} set { m_dumpLogFormat			= value; } }


        /// <summary>
        /// The banner is logged through Info only after the new level is stored, so it appears
        /// whenever the new level is not None.
        /// </summary>
        private static void DumpStart(DumpLevel level) {
        	m_dumpLevel = level;
        	if(m_dumpLevel != DumpLevel.None){
	            Info("=============================================================");
	            Info("= DUMP START                                                =");
	            Info("=============================================================");
            }
        }

		/// <summary>
		/// Example: with the default format "%T: %S [%M]" and the message "ok", the line is the
		/// timestamp, a colon, "ok", then the caller as Namespace.Type.Method in brackets. %V and
		/// %N come from the entry assembly.
		/// </summary>
		private static string FormatMessage(string msg){
			m_tblLogFormatCodes["%T"] = DateTime.Now.ToString(DumpTimestampFormat);
			m_tblLogFormatCodes["%V"] = GetAssemblyVersion().ToString();
			m_tblLogFormatCodes["%N"] = GetAssemblyName();
			m_tblLogFormatCodes["%M"] = String.Format("{0}.{1}",GetCallerMethod().DeclaringType.FullName, GetCallerMethod().Name);
			m_tblLogFormatCodes["%S"] = msg;
			return ReplaceAll(DumpLogFormat, m_tblLogFormatCodes);
		}
		
		/// <summary>
		/// Replaces every occurrence of each key with its value, one key after another, in the
		/// dictionary's enumeration order.
		/// </summary>
		private static string ReplaceAll(string baseString, Dictionary<string, string> patternValues){
			foreach(KeyValuePair<string, string> item in patternValues){
				baseString = baseString.Replace(item.Key, item.Value);
			}
			return baseString;
		}

        private static void InternalAppend(string msg) {
            try{
                using(StreamWriter sw = new StreamWriter(m_dumpFileName, true)){
                    sw.WriteLine(msg);
                    sw.Close();
                }
            }
            catch(Exception){}
        }


		private static void InternalDump(object o, DumpLevel msgLevel){
			try{
				bool doWrite = false;
				
				// Example: at Warning level, Error and Warning messages pass but Information does
				// not. At None no case matches, so nothing is written.
				switch(m_dumpLevel){
					case DumpLevel.Error:		doWrite = (msgLevel == DumpLevel.Error);									break;
					case DumpLevel.Warning:		doWrite = (msgLevel != DumpLevel.Information);								break;
					case DumpLevel.Information:	doWrite = true;																break;
				}

				if(!doWrite){
					return;
				}
				
				// A null object still produces a line, with placeholder text.
				string msg = ((o != null)?(o.ToString()):("!INTERNAL DUMP ERROR: dump text not specified!"));
				
				msg = FormatMessage(msg);
					
				if(m_dumpToScreen)
					Console.WriteLine(msg);
				
				if(m_dumpToFile)
					InternalAppend(msg);
					
				if(m_dumpToLog)
					Log(m_logSource, m_logName, msg, msgLevel);
			}
			catch{}
        }

		private static MethodBase GetCallerMethod(){
            StackFrame sf = GetCallerFrame();
            if(sf != null){
                return sf.GetMethod();
            }
            return null;
		}
		
		private static Version GetAssemblyVersion(){
			return GetAssembly().GetName().Version;
		}
		
		private static string GetAssemblyName(){
			return Path.GetFileName(GetAssembly().Location);
		}
		
		private static Assembly GetAssembly(){
			return Assembly.GetEntryAssembly();
		}

        /// <summary>
        /// Walks the stack from the innermost frame and returns the first frame whose method is not
        /// declared in Dump, which is the code that called the logging method.
        /// </summary>
        private static StackFrame GetCallerFrame(){
            StackTrace st = new StackTrace();
            Type curType = typeof(Dump);
            
            foreach(StackFrame sf in st.GetFrames()){
                if(!sf.GetMethod().DeclaringType.Equals(curType)){
                    return sf;
                }
            }
            return null;
        }

        public static void Info(Hashtable h){
        	foreach(DictionaryEntry e in h){
        		InternalDump(String.Format("{0}: {1}",e.Key, e.Value), DumpLevel.Information);
        	}
        }
        
		public static void Info(object o){
			InternalDump(o, DumpLevel.Information);
		}
		
		public static void Info(string format, params object[] o){
			Info((object)string.Format(format, o));
		}

		public static void Warning(object o){
			Warning(o, null);
		}
		
		public static void Warning(Exception e){
			Warning("", e);
		}
		
		/// <summary>
		/// At Warning level only the exception message is logged, whereas Error writes the full
		/// exception text.
		/// </summary>
		public static void Warning(object o, Exception e){
			InternalDump("Warning: " + o.ToString(), DumpLevel.Warning);
			if(e != null){ InternalDump("\t" + e.Message, DumpLevel.Warning); }
		}
		
		public static void Warning(string format, params object[] o){
			Warning((object)string.Format(format, o));
		}

		public static void Warning(string format, Exception e, params object[] o){
			Warning((object)string.Format(format, o), e);
		}

		public static void Error(object o){
			Error(o, null);
		}
		
		public static void Error(Exception e){
			Error("", e);
		}
		
		public static void Error(object o, Exception e){
			InternalDump("Error: " + o.ToString(), DumpLevel.Error);
			if(e != null){ InternalDump("--- BEGIN EXCEPTION ---" + Environment.NewLine  + e.ToString() + Environment.NewLine + "--- END EXCEPTION ---", DumpLevel.Error); }
		}
		
		public static void Error(string format, params object[] o){
			Error((object)string.Format(format, o));
        }

		/// <summary>
		/// With an empty format, only "Error: " and the exception text are written, with no
		/// BEGIN/END markers.
		/// </summary>
		public static void Error(string format, Exception e, params object[] o){
			if(string.IsNullOrEmpty(format)){
				InternalDump("Error: " + e.ToString(), DumpLevel.Error);
			} else {
				Error((object)string.Format(format, o), e);
			}	
		}
		
		public static char Keypress(){
			return Keypress(null);
		}

		/// <summary>
		/// Waits for a key only when dumping is on and output goes to the screen; otherwise it
		/// returns the null character at once.
		/// </summary>
		public static char Keypress(string s){
			if(!DumpEnabled || !DumpToScreen) {
				return '\0';
			}
			
			if(s != null){
				Console.WriteLine(s);
			}
			Console.Write("Press a key to continue ...");
			return Console.ReadKey().KeyChar;
		}

		public static void ThrowException(object s){
			ThrowException(s, null);
		}

		public static void ThrowException(Exception e){
			ThrowException("", e);
		}

		/// <summary>
		/// Logs the text at Error level before throwing. A given exception is rethrown; otherwise a
		/// new Exception with the text of s is thrown.
		/// </summary>
		public static void ThrowException(object s, Exception e){
           
			string dump = String.Format("Exception: {0} {1}", s, ((e != null)?(e.Message):("")));
			Error((object)dump);
			if(e != null){
				throw e;
			} else {
				throw new Exception(s.ToString());
			}
		}
		
		public static void ThrowException(string format, params object[] o){
			ThrowException((object)string.Format(format, o));
        }
		public static void ThrowException(string format, Exception e, params object[] o){
			ThrowException((object)string.Format(format, o), e);
		}

		/* Public EventLog methods */
		public static bool ExistLog(string eventLogName){
			return EventLog.SourceExists(eventLogName);
		}
		
		/// <summary>
		/// Besides creating the source with an overwrite-as-needed overflow policy, this fills
		/// LogName when it is empty and LogSource when it is an empty string, even when creation is
		/// skipped.
		/// </summary>
		public static void CreateLog(string sourceAppName, string eventLogName){
			try
			{
				if (!EventLog.SourceExists(sourceAppName)){
					EventLog.CreateEventSource(sourceAppName, eventLogName);
					EventLog eventLog = new EventLog(eventLogName);
					eventLog.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 0);
					eventLog.Close();
				}
				else 
				{
					Error("Log repository già esistente, creazione abortita");
					Error("Event Log Name: " + eventLogName);
					Error("Source Application: " + sourceAppName);
				}
				
				if(string.IsNullOrEmpty(m_logName)){ m_logName = eventLogName; }
				if(m_logSource.Equals("")){ m_logSource = sourceAppName; }
			}
			catch(Exception e){
				Error("CreateLog fail", e);
			}
		}
		
		public static void DeleteLog(string sourceName, string logName){
			if(EventLog.SourceExists(sourceName)){
				EventLog.DeleteEventSource(sourceName);
				EventLog.Delete(logName);
			}
		}
		
		/// <summary>
		/// Before any level filtering, the log name is checked with SourceExists. If that check
		/// fails, the request is reported through Error and dropped.
		/// </summary>
		public static void Log(string sourceAppName, string eventLogName, 	string message, EventLogEntryType type){
			if (!EventLog.SourceExists(eventLogName)){
				Error("Impossibile completare la richiesta di Log in quanto non esiste il repository specificato:");
				Error("Event Log Name: " + eventLogName);
				Error("Source Application: " + sourceAppName);
				Error("Message: " + message);
				Error("Type: " + type);
				return;
			}
			
			// The cases fall through with goto. Information lets through information, audit,
			// warning and error entries; Warning lets through warning and error; Error lets
			// through error only; None lets nothing through. Write failures are reported through
			// Error rather than thrown.
			bool doWrite = false;
			switch(DumpLevel){
				case DumpLevel.None:
					break;
				case DumpLevel.Information:
					doWrite = (doWrite || 
						(type == EventLogEntryType.Information) || 
						(type == EventLogEntryType.FailureAudit) || 
						(type == EventLogEntryType.SuccessAudit) );
				goto case DumpLevel.Warning;
				case DumpLevel.Warning:
					doWrite = (doWrite || (type == EventLogEntryType.Warning));
				goto case DumpLevel.Error;
				case DumpLevel.Error:
					doWrite = (doWrite || (type == EventLogEntryType.Error));
					break;
			}
				
			if(!doWrite){
				return;
			}
			
			try{
				
				EventLog.WriteEntry(sourceAppName, message, type);
			}
			catch(Exception e){
				Error("Errore nella scrittura del LOG");
				Error("Event Log Name: " + eventLogName);
				Error("Source Application: " + sourceAppName);
				Error("Message: " + message);
				Error("Type: " + type);
				Error("", e);
			}
		}
		
		/// <summary>
		/// Returns a new EventLog for LogName on every access, or null when LogName is unset or
		/// empty.
		/// </summary>
		public static EventLog LogObject{
			get {
				if( (m_logName != null) && (!m_logName.Equals("") )){
					return new EventLog(m_logName);
				}
				return null;
			}
		}
		
		/// <summary>
		/// Warning and Error both map to the Error entry type; every other level maps to
		/// Information.
		/// </summary>
		private static void Log(string logSource, string logName, string msg, DumpLevel msgLevel){
			EventLogEntryType eventLogType;
			switch(msgLevel){
				case DumpLevel.Warning: eventLogType = EventLogEntryType.Error; break;
				case DumpLevel.Error: eventLogType = EventLogEntryType.Error; break;
				default: eventLogType = EventLogEntryType.Information; break;
			}
 			Log(logSource, logName, msg, eventLogType);
		}

		/// <summary>
		/// Dump initializer
		/// </summary>
		/// <param name="rk">Key</param>
 		public static void Initialize(RegistryKey rk){
 			bool debugEnabled = ((int)rk.GetValue("DebugEnabled", 0) == 1);
            m_dumpFileName = (string)rk.GetValue("DebugFile", m_dumpFileName);
 			m_dumpLevel = (DumpLevel)rk.GetValue("DebugLevel", m_dumpLevel);
 			m_dumpToFile = (debugEnabled && !string.IsNullOrEmpty(m_dumpFileName));
 			m_dumpToLog = false;
			m_dumpToScreen = false;
 		}
	}
}
