using System;
using System.IO;
using System.Collections;
using System.Text;
using System.Diagnostics;
using System.Net.Mail;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Reflection;
using System.Resources;
using System.Threading;

[assembly: CLSCompliant(true)]
namespace LotusManager
{
	// -- Containes global public utility functions.

	public class Util
	{
#region Fields

		private static readonly string NewLine = System.Environment.NewLine;
		private static readonly string NewLine2 = System.Environment.NewLine + System.Environment.NewLine;
		private static ResourceManager resMan = null;
		private static readonly TraceSwitch mySwitch = new TraceSwitch("TraceLevelSwitch", "Entire Application");
		public static readonly string AppOutputDirectory = @"BlueCielo\IC-Meridian\LotusNotes Integration";
		#endregion

		#region "Constructor"

		static Util()
		{
			if ( resMan == null )
			{
				Assembly myAssembly = Assembly.GetExecutingAssembly();
				resMan = new ResourceManager("ICEmailArchiver.Resource", myAssembly);
			}
		}

		#endregion

		#region "Properties"
		public static bool TraceWarnings
		{
			get
			{
				return (mySwitch.TraceWarning);
			}
		}

		public static bool TraceInfo
		{
			get
			{
				return (mySwitch.TraceInfo);
			}
		}

		public static bool TraceVerbose
		{
			get
			{
				return (mySwitch.TraceVerbose);
			}
		}
		#endregion

		#region "Functions"

		public static string GetExceptionDescription(Exception exception)
		{
			Exception tmpException = exception;
			StringBuilder messageBuilder = new StringBuilder();
			messageBuilder.AppendFormat("{0}", tmpException.Message);
			// Messages of the whole inner-exception chain are joined with "; ", outermost first.
			while ( tmpException.InnerException != null )
			{
				tmpException = tmpException.InnerException;
				messageBuilder.AppendFormat("; {0}", tmpException.Message);
			}
			return messageBuilder.ToString();
		}

		// This function formats and returns the specified error (Exception) text.
		public static string GetErrorText(string text, Exception ex)
		{
			String errText = "";
			if (text != null)
			{
				errText = text;
			}

			if (ex != null)
			{
				// Here the raw text is used, so a null text with an exception starts with nothing
				// before the header.
				errText = text + Util.NewLine2 + LotusManagerUI.Properties.Resources.Util_GetErrorTextMsg + Util.NewLine2 +
					"  Message: " + ex.Message + Util.NewLine +
					"  Source: " + ex.Source + Util.NewLine2 +
					"  Stack Trace:" + Util.NewLine + ex.StackTrace + Util.NewLine;
			}

			return errText;
		}

		// This function writes the specified error (Exception) text to the trace.
		public static void ReportError(string text, Exception ex)
		{
			string errText = text;
			if (ex != null)
			{
				// The exception text is appended with no separator after the given text.
				errText = text + ex.ToString();
			}
			Trace.WriteLine(DateTime.Now.ToString("g") + " " + errText);
		}

		public static void  ReportError(Exception ex)
		{
			string caption = LotusManagerUI.Properties.Resources.Util_ProgramCaptionMsg;
			string msg = Util.GetExceptionDescription(ex);
			Trace.WriteLine( System.DateTime.Now.ToString("g")  + " " + ex.ToString());
		}

		public static void ReportError(string text)
		{
			ReportError(text, null);
		}

		// This function formats the specified error (Exception) text and writes it to the trace.
		public static void LogError(string text, Exception ex)
		{
			string errText = Util.GetErrorText(text, ex);

			Trace.WriteLine(DateTime.Now.ToString("g") + " " + errText);
		}

		public static void LogInfo(string text)
		{
			if ( Util.TraceInfo )
			{
				Trace.WriteLine(DateTime.Now.ToString("g") + " " + text);
			}
		}

		public static void LogWarning(string text)
		{
			if ( Util.TraceWarnings )
			{
				Trace.WriteLine(DateTime.Now.ToString("g") + " " + text);
			}
		}

		public static void LogVerbose(string text)
		{
			if (Util.TraceVerbose)
			{
				Trace.WriteLine(DateTime.Now.ToString("g") + " " + text);
			}
		}

		public static string CheckFolderName(string folderName)
		{
			// An empty name or a lone backslash means no folder and is reported as valid.
			if (folderName.Length == 0 || folderName == @"\")
				return "";

			// check for invalid characters
			if (folderName.IndexOfAny(Path.GetInvalidPathChars()) >= 0)
			{
				return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg1, 
					folderName);
			}
			if (folderName.IndexOfAny(new Char[] {'?', '*', ':'}) >= 0)
			{
				return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg1, 
					folderName);
			}
			if (!Path.IsPathRooted(folderName))
			{
				return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg2, 
					folderName);
			}
			// Only roots equal to a single backslash pass, so drive letters and UNC paths are
			// rejected, e.g. "\Inbox\Sub" is accepted.
			if (Path.GetPathRoot(folderName) != @"\")
			{
				return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg2, 
					folderName);
			}
			// check each folder name separated by "\"
			string[] ss = folderName.Split('\\');
			for (int i = 0; i < ss.Length; i++)
			{
				// check for empty folder names
				if (ss[i].Trim().Length == 0 && (i != 0 && i != ss.Length-1))
				{
					return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg3, 
						folderName);
				}
				// check for folder names consisting only of "."
				if (ss[i].Contains(".") && ss[i].Replace(".", "").Trim().Length == 0)
				{
					return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg4, 
						folderName);
				}
				// check for reserved words
				Regex reservedCheck = new Regex("^(AUX|NUL|CON|PRN|COM\\d|LPT\\d)$", RegexOptions.CultureInvariant);
				// Parts are trimmed and uppercased first, so " nul " counts as reserved.
				if (reservedCheck.IsMatch(ss[i].Trim().ToUpperInvariant()))
				{
					return String.Format(LotusManagerUI.Properties.Resources.Util_CheckFoldersMsg5,
						folderName, ss[i]);
				}
			}
			// An empty string means valid; any other return is the message to show.
			return "";
		}

		// Splits text acording to the set of characters given in seperators.
		// Similar to other Split functions except that text in quotes is not
		// split. The quotes around quoted text are not part of the result.
		// text: text to split
		// seperators: characters to seperate matches
		// quotes: characters to group matches
		// return: array of seperated strings
		public static string[] SplitQuoted(string text, string seperators, string quotes)
		{
			if (text == null)
			{
				throw new ArgumentNullException("text", LotusManagerUI.Properties.Resources.Util_SplitQuotedMsg);
			}

			// Specify default seperater characters
			if (seperators == null || seperators.Length < 1)
			{
				seperators = " \t";
			}

			// Specify default grouping quote characters
			if (quotes == null || quotes.Length < 1)
			{
				// Two quote characters; both open and close use the double quote.
				quotes = @"""""";
			}

			// A match is either text between the open and close quote
			// or a run of characters that are not seperators.
			ArrayList splitText = new ArrayList();
			string openQuote = Regex.Escape(quotes[0].ToString());
			string closeQuote = Regex.Escape(quotes[quotes.Length-1].ToString());
			// Separators go inside a character class unescaped, so a ']', '\' or '^' in them
			// changes the pattern.
			string pattern = @"\s*(" + openQuote + @"([^" + closeQuote + @"]*)" + closeQuote + @"|([^" + seperators + @"]+))\s*";
			foreach ( Match m in Regex.Matches(text, pattern) )
			{
				// m.Groups[3] holds unquoted text,
				// m.Groups[2] the text between the quotes
				string value = m.Groups[3].Value;
				// Groups[3] is empty for a quoted match, so an empty quoted pair "" yields an
				// empty string in the result.
				if ( value != null && value.Length > 0 )
				{
					splitText.Add(value);
				}
				else
				{
					splitText.Add(m.Groups[2].Value);
				}
			}
			return (string[])splitText.ToArray(typeof(string));
		}

		public static string[] SplitQuoted(string text)
		{
			return SplitQuoted(text, null, null);
		}

		public static string GetAppPath()
		{
			// get module name (ie. filename)
			string appPath = System.IO.Path.GetDirectoryName((new Uri(Assembly.GetExecutingAssembly().GetName().CodeBase)).LocalPath);
			// Under these test runners the path is replaced with a fixed folder.
			if(appPath.IndexOf("NUNIT",StringComparison.InvariantCultureIgnoreCase) > 0 || appPath.IndexOf("ZANEBUG",StringComparison.InvariantCultureIgnoreCase) > 0)
				return @"D:\Prj\Teldavio\ImapImporterTest\ImapImporterTest\bin\Release";
			else
				return appPath;
		}

		public static string GetMetFileName()
		{
			string appPath = GetAppPath();
			// get current language
			string lang = Thread.CurrentThread.CurrentCulture.Name;
			// construct path to MetFile with language name (ie. appPath\en-US)
			String metFile = appPath + Path.DirectorySeparatorChar + lang + Path.DirectorySeparatorChar + "ImapImporterTest.met";

			// if it doesn't exist, try without sublanguage (ie. appPath\en)
			if (!File.Exists(metFile))
			{
				EnvTemplateNotFound(metFile);
				lang = Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName;
				metFile = appPath + Path.DirectorySeparatorChar + lang + Path.DirectorySeparatorChar + "ImapImporterTest.met";
				if (!File.Exists(metFile))
				{
					EnvTemplateNotFound(metFile);
					// or if still doesn't exist then use the application folder (ie. appPath)
					metFile = appPath + Path.DirectorySeparatorChar + "ImapImporterTest.met";
					if (!File.Exists(metFile))
					{
						EnvTemplateNotFound(metFile);
						// or if still doesn't exist then use the default language (ie. appPath\EN)
						metFile = appPath + Path.DirectorySeparatorChar + "EN" + Path.DirectorySeparatorChar + "ImapImporterTest.met";
						if (!File.Exists(metFile))
						{
							EnvTemplateNotFound(metFile);
							return null;
						}
					}
				}
			}
			return metFile;
		}

		private static void EnvTemplateNotFound(string MetFileName)
		{
			LogVerbose(String.Format(LotusManagerUI.Properties.Resources.Util_NoTemplateMsg, MetFileName));
		}
		public static Boolean IsValidAddress(string address)
		{
			if (address == null)
			{
				return false;
			}
			// Only top-level domains of 2 to 4 letters are accepted.
			Regex emailCheck = new Regex(@"^[A-Z0-9._%+-/]+@[A-Z0-9.-]+\.[A-Z]{2,4}$", RegexOptions.IgnoreCase | RegexOptions.CultureInvariant);
			return emailCheck.Match(address).Success;
		}

		public static string TrimIndex(string filename)
		{
			try
			{
				string fileNameWithoutExtension = Path.GetFileNameWithoutExtension(filename);
				string fileExtension = Path.GetExtension(filename);
				// Strips a trailing " (n)" copy index, e.g. "report (2).pdf" becomes "report.pdf";
				// on an exception the input comes back unchanged.
				filename = Regex.Replace(fileNameWithoutExtension, @"\s\([0-9]+\)$", "") + fileExtension;
			}
			catch {}
			return filename;
		}

		// detect whether or not the user has permission to write to a certain directory
		// if the directory doesn't exist, the check of that directory will surely fail
		public static bool IsWriteAllowed(string directory)
		{
			bool allowed = false;
			// A random name keeps the probe from touching an existing file.
			string path = System.IO.Path.Combine(directory, Guid.NewGuid().ToString());
			try 
			{
				using (File.Create(path)) {}
				File.Delete(path);
				allowed = true;
			}
			catch {}
			return allowed;
		}

		public static string GetDefaultDirectory()
		{
			string dir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
			try
			{
				dir = Path.Combine(dir, "LotusNotes Integration");
				if (!Directory.Exists(dir))
				{
					Directory.CreateDirectory(dir);
				}
				else if (!IsWriteAllowed(dir))
				{
					dir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
				}
			}
			catch {}
			return dir;
		}

		public static string DeSerialize(string serialText)
		{
			// Each character is XORed with this value and cast back to char, so only its low 16
			// bits matter; applying the method twice returns the input.
			int serial = 10100111;
			System.Text.StringBuilder message = new System.Text.StringBuilder(serialText.Length);
			foreach (char c in serialText.ToCharArray())
				message.Append( (char) (c ^ serial) );
			return message.ToString();
		}

		public static bool AttachmentMatchesFilter(string filename, string filter)
		{
			if (filename == null)
			{
				return false;
			}
			if (filter == null)
			{
				return false;
			}
			// The whole filename must equal the first match, so a partial hit such as "*.doc"
			// against "a.docx" is rejected.
			return (Regex.Match(filename, WildcardToRegex(filter), RegexOptions.IgnoreCase | RegexOptions.CultureInvariant).Value == filename) ? true : false;
		}

		public static string WildcardToRegex(string wildcard)
		{
			if (wildcard == null)
			{
				return null;
			}
			// '*' and '?' are absent here because they are translated above.
			string special = "+()^$.{}[]|\\";
			StringBuilder regexString = new StringBuilder();
			foreach (char c in wildcard.ToCharArray())
			{
				if (c == '*')
				{
					regexString.Append(".*");
				}
				else if (c == '?')
				{
					// '?' maps to ".?", so it also matches no character: "a?.txt" accepts "a.txt".
					regexString.Append(".?");
				}
				else if (special.IndexOf(c) != -1)
				{
					regexString.Append('\\').Append(c);
				}
				else
				{
					regexString.Append(c);
				}
			}
			// Lowercasing also turns escapes like \D or \S into \d or \s; matching stays
			// case-insensitive through the caller's IgnoreCase.
			return regexString.ToString().ToLower();
		}

		#endregion
	}
}
