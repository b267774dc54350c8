using System;
using System.IO;
using System.Text;
using System.Collections;
using System.Collections.Specialized;
using System.Linq;
using LotusManagerUI.Properties;
using log4net;
using System.Threading;

namespace LotusManager
{
    /// <summary>
    /// Gets the sections and values from an INI file.
    /// </summary>
    public class IniFile
    {
        /// <summary>
        /// The logger is named after the class's short name, IniFile.
        /// </summary>
        private static readonly ILog log = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name);
        private string fileName;
        //Hashtable of section names containing name/value collections.
        private Hashtable m_sections;

        /// <summary>
        /// Instantiates the IniFile class with the path and file name corresponding with the INI file.
        /// </summary>
        /// <param name="fileName">The file name string, with the correct path.</param>
        public IniFile(string fileName)
        {
            this.fileName = fileName;
        }

        /// <summary>
        /// Reads the sections and values from the INI file.
        /// </summary>
        public void Read()
        {
            // Each call starts over and discards sections loaded by an earlier Read.
            m_sections = new Hashtable();

            //The default Windows code page will determine the encoding to use.
            int iCodePage = Thread.CurrentThread.CurrentCulture.TextInfo.ANSICodePage;
            // This is only logged. The reader below uses Encoding.Default, the system ANSI code
            // page, which can differ from the current culture's page.
            log.DebugFormat("Codepage = {0}", iCodePage);
            log.DebugFormat("Encoding = {0}", System.Text.Encoding.GetEncoding(iCodePage).EncodingName);

            using (StreamReader stmReader = new StreamReader(fileName, System.Text.Encoding.Default))
            {

                // A header is uppercased, with its first character dropped and every ] removed, so
                // "[ Mail ]" becomes "MAIL". Until the first header this stays null, and
                // Hashtable.Add throws on a null key.
                string sSectionName = null;
                // Lines are trimmed, and blank lines and lines starting with ; are skipped. A pair
                // line is split on its first =, so "a=b=c" gives key "a" and value "b=c", and a
                // line without = is ignored without error.
                string sLine
                    ;

                //The current name/value collection object.
                NameValueCollection tmpNameValueCol = null;

                //Read every line from thje INI file to the end of the file.
                while ((sLine = stmReader.ReadLine()) != null)
                {
                    //Remove whitespace from the begining and end of the line.
                    sLine = sLine.Trim();

                    //Ignore blank lines or comments (line begins with ;).
                    if (sLine.Length > 0 && !sLine.StartsWith(";"))
                    {
                        //If we find a new section name
                        if (sLine.StartsWith("["))
                        {
                            //Set the current section name
                            //Section name is between [ and ], remove [ and then replace ] with nothing.
                            sSectionName = sLine.Remove(0, 1).Replace("]", "").Trim().ToUpper();

                            //Clear the current name/value collection so we creare a new item next time we need it.
                            tmpNameValueCol = null;
                        }
                        else//not a new section name so this should be a name/value pair with = between them
                        {
                            //Split the name/value pair based on position of =
                            string[] arrNameValue = sLine.Split(new char[] { '=' }, 2);

                            //If we have a name/value pair (array with two items) then save it in the hashtable.
                            if (arrNameValue.Length == 2)
                            {

                                //We need a name/value collecton object to store this name/value pair so create one if we have not done so.
                                if (tmpNameValueCol == null)
                                {
                                    // A section is stored only when its first pair arrives, so a
                                    // header with no pairs never appears. The same header
                                    // appearing twice with pairs makes Hashtable.Add throw on the
                                    // duplicate key.
                                    tmpNameValueCol = new NameValueCollection();
                                    //Save the name/value collecton to the hashtable keyed by the the section name.
                                    m_sections.Add(sSectionName, tmpNameValueCol);
                                }

                                // NameValueCollection compares keys case-insensitively, so "Host"
                                // and "HOST" in one section count as a duplicate.
                                if (tmpNameValueCol.GetValues(arrNameValue[0].Trim()) != null)
                                {
                                    string errorMessage = string.Format(Resources.Settings_IniFileMultipleRefsError, arrNameValue[0].Trim());
                                    // This ends the read part-way. Sections parsed before the
                                    // duplicate stay in m_sections.
                                    throw new Exception(errorMessage);
                                }

                                //Add name/value pair to the current section name/value collection.
                                tmpNameValueCol.Add(arrNameValue[0].Trim(), arrNameValue[1].Trim());
                            }

                        }
                    }

                }

                stmReader.Close();
            }//end of using statement which will close and dispose the reader

        }

        /// <summary>
        /// Gets the keys corresponding to values in the specified section of the INI file.
        /// </summary>
        /// <param name="SectionName">The section name, without the brackets.</param>
        /// <returns>The array of keys. Null if they are not found.</returns>
        public string[] GetSectionKeys(string SectionName)
        {
            // Before Read this returns null, as do the other getters. Section lookup ignores case
            // because names are stored uppercased.
            if (m_sections == null)
            {
                return null;
            }

            //Get the collection of name/value items.
            NameValueCollection tmpNameValueCol = (NameValueCollection)m_sections[SectionName.ToUpper()];

            if (tmpNameValueCol == null)
            {
                return null;
            }

            return tmpNameValueCol.AllKeys;
        }

        /// <summary>
        /// Gets a string with the value categorized by key in an specified section of the INI file.
        /// </summary>
        /// <param name="SectionName">The section name, without the brackets.</param>
        /// <param name="KeyName">The key identifying the value to be extracted.</param>
        /// <returns>The string corresponding with the value. Null if the key is not found.</returns>
        public string GetString(string SectionName, string KeyName)
        {
            if (m_sections == null)
            {
                return null;
            }
            //Get the collection of name/value items.
            NameValueCollection tmpNameValueCol = (NameValueCollection)m_sections[SectionName.ToUpper()];

            if (tmpNameValueCol != null)
            {
                // Key lookup ignores case. A key written as "key=" returns an empty string, not
                // null, so GetStringValue keeps it instead of the default.
                return tmpNameValueCol[KeyName];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Gets a string value based on a section and key. If the key/value pair is null, a default value will be returned.
        /// </summary>
        /// <param name="SectionName">The section name, without the brackets.</param>
        /// <param name="KeyName">The key identifying the value to be extracted.</param>
        /// <param name="DefaultValue">The default string value.</param>
        /// <returns>The string corresponding with the value associated with the key.</returns>
        public string GetStringValue(string SectionName, string KeyName, string DefaultValue)
        {
            string v = GetString(SectionName, KeyName);
            if (v == null)
            {
                v = DefaultValue;
            }
            return v;
        }

        /// <summary>
        /// Gets an integer based on the section and key where the value is stored.
        /// </summary>
        /// <param name="SectionName">The section name, without the brackets.</param>
        /// <param name="KeyName">The key identifying the value to be extracted.</param>
        /// <param name="DefaultValue">The default value to be returned when it has not been possible to extract the value or convert it to intger.</param>
        /// <returns>The integer corrsponding with the extracted value or the default one.</returns>
        public int GetIntegerValue(string SectionName, string KeyName, int DefaultValue)
        {
            int iRetVal;
            // TryParse fails on null, empty, non-numeric or out-of-range text such as
            // "3000000000", so all of these return DefaultValue.
            if (int.TryParse(GetString(SectionName, KeyName), out iRetVal))
                return iRetVal;
            else
                return DefaultValue;
        }

        /// <summary>
        /// Gets a boolean based on the section and key where the value is stored.
        /// </summary>
        /// <param name="SectionName">The section name, without the brackets.</param>
        /// <param name="KeyName">The key identifying the value to be extracted.</param>
        /// <param name="DefaultValue">The default value to be returned when it has not been possible to extract the value or convert it to boolean.</param>
        /// <returns>The boolean corrsponding with the extracted value or the default one.</returns>
        public bool GetBooleanValue(string SectionName, string KeyName, bool DefaultValue)
        {
            bool bRetVal;
            // Only "true" or "false", in any case, parse. Text such as "yes", "1" or an empty
            // value returns DefaultValue.
            if (Boolean.TryParse(GetString(SectionName, KeyName), out bRetVal))
                return bRetVal;
            else
                return DefaultValue;
        }

        /// <summary>
        /// Check if a section is available.
        /// </summary>
        /// <param name="sectionName">The section name.</param>
        public bool IsSectionAvailable(string sectionName)
        {
            // Requires Read to have run first. A header with no pairs is never stored, so this
            // returns false for it.
            if (m_sections[sectionName.ToUpper()] != null)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Count the number of stored sections.
        /// </summary>
        public int GetSectionsCount()
        {
            // Requires Read to have run first. Headers without pairs are not counted.
            return m_sections.Count;
        }
    }
}
