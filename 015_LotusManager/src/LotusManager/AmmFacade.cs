/*
 * Wraps a COM document repository in one managed object that also implements the client and
 * import-host interfaces those COM components call back. OpenVault creates and opens m_rep, then
 * Services_Start registers this object in m_Svc and loads metadata into m_MDS once; Services_Stop
 * and CloseVault undo that. Batch_ImportFiles sets _emailList only around ImportFiles so
 * DocTypeMapping can map each file, then records DocIDs that Batch_SetProperties,
 * Batch_CreateReferences and Batch_Release use. The static checkedContexts list lets vaults that
 * passed the native authentication check skip it later. Most methods release each COM object they
 * obtain in a finally block.
 */
namespace LotusManager
{
	using System;
	using System.Runtime.InteropServices;
	using FenveTor.InnoCielo.Interop.AMEdm;
	using FenveTor.InnoCielo.Interop.AMEdmUI;
	using System.Collections;
    using FenveTor.InnoCielo.Interop.AMAutoSO;
    using FenveTor.InnoCielo.Interop.AMAutoEx;
    using log4net;
    using FenveTor.InnoCielo.Interop.AMPersistEnv;
    using FenveTor.InnoCielo.Interop.AMOm;
    using FenveTor.InnoCielo.Interop.AMVault;
    using System.Windows.Forms;
    using System.Reflection;
    using Microsoft.Win32;
    using System.Data;
    using FenveTor.InnoCielo.Interop.AMOmlUI;
    using FenveTor.InnoCielo.Interop.AMUI;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.Text;
    using System.IO;


    [ComVisible(true)]
    public partial class AmmFacade : IAMClientApp, IAMImportHost2, IAMImportHost, IAMImportOptions, IAMViewAsyncService, IDisposable
    {
        #region Private Members...

        /// <summary>
        /// Logger named after the declaring type. In a static field initializer GetCurrentMethod is
        /// the type initializer, so DeclaringType is this class and every instance shares one
        /// logger.
        /// </summary>
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType.Name);
        /// <summary>
        /// Set once by Dispose(bool). Most public operations check it first and throw
        /// ObjectDisposedException, so a disposed facade cannot reach the released repository.
        /// </summary>
        private bool disposed = false;
        /// <summary>
        /// Cached result of IsWimOff, refreshed by OpenVault right after each successful open and
        /// before services are restarted.
        /// </summary>
        private bool m_WimOFF = false;
        /// <summary>
        /// True once m_MDS.LoadMetaData has run for the current repository. Services_Start skips
        /// reloading while it is true, and Services_Stop clears it so the next start reloads.
        /// SetProperties2 and Batch_CreateReferences fire the metadata event calls only when it is
        /// set.
        /// </summary>
        private bool m_bMetadataLoaded = false;
        /// <summary>
        /// Current repository; null means no vault is connected. OpenVault and CreateVault assign
        /// it, Release clears it, and HelperOpenRepository sets it to null when the native
        /// authentication check fails, so callers must not assume it survives an open.
        /// </summary>
        AMDocumentRepository m_rep;
        private const string THIS_CLASS_NAME = "AmmFacade";
        //Services
        private AMStall m_Stall;
        /// <summary>
        /// Metadata script object. Its context is set to a repository or document right before each
        /// use and reset to null right after, which is the pattern every caller below follows.
        /// </summary>
        private AMScriptObject m_MDS;
        /// <summary>
        /// Service provider handed to the COM UI and extender objects. The constructor registers
        /// three services and Services_Start adds three more that all point at this object.
        /// </summary>
        private AMServiceProvider m_Svc;
        /// <summary>
        /// Holds the caller's message list only while ImportFiles runs inside Batch_ImportFiles;
        /// DocTypeMapping reads it to answer the host per file.
        /// </summary>
        private IList<EmailMessage> _emailList;
        /// <summary>
        /// Arguments exchanged with the host through get_Argument and set_Argument, keyed through
        /// NoCaseStringsEqualityComparer. DocTypeMapping also copies each matched item's Arguments
        /// in here.
        /// </summary>
        private Dictionary<string, object> clientArguments;
        /// <summary>
        /// HKLM key whose default value HelperOpenRepository and SelectVault read as the file path
        /// handed to LoadLibrary before resolving CheckVaultAuthentication.
        /// </summary>
        private const string reg_AmVault_AmVaultLink = @"SOFTWARE\Classes\CLSID\{40FCAEB5-5AD5-11D3-9ED1-00E02944A7CD}\InprocServer32";
        /// <summary>
        /// Backing store for the File property of the import-options interface.
        /// </summary>
        private string fileCurrentlyBeingImported;

        /// <summary>
        /// Static, so it is shared by every instance and by the static dialog helpers. An entry is
        /// added only after a vault passes the native check, and lookups compare all three fields
        /// with String.Compare ignoring case.
        /// </summary>
        internal static List<CheckedContext> checkedContexts = new List<CheckedContext>();

        /// <summary>
        /// Identifies a checked vault by machine, datastore and vault name; two contexts match when
        /// all three strings are equal ignoring case.
        /// </summary>
        internal struct CheckedContext
        {
            internal string machineName;
            internal string datastoreName;
            internal string vaultName;

            public CheckedContext(string _machineName, string _datastoreName, string _vaultName)
            {
                machineName = _machineName;
                datastoreName = _datastoreName;
                vaultName = _vaultName;
            }
        }

        /// <summary>
        /// Signature used to call the native CheckVaultAuthentication export: the repository is
        /// marshaled as an IDispatch pointer and the parent window is an int. Callers treat any
        /// nonzero return as a failed check.
        /// </summary>
        private delegate int NativeInvoker([MarshalAs(UnmanagedType.IDispatch)] object rep, int ParentWindow);

        #endregion

        #region Native calls and ....

        /// <summary>
        /// Managed in place of user32's GetDesktopWindow: there is no desktop window to parent the host's
        /// dialogs to, so the handle is 0 (no parent).
        /// </summary>
        static IntPtr GetDesktopWindow()
        {
            // Callers turn this into an int with ToInt32 or a cast, so every dialog and SetContext
            // call that uses it passes 0 as the parent window.
            return IntPtr.Zero;
        }

        /// <summary>
        /// LoadLibrary, GetProcAddress and FreeLibrary are used as a set in HelperOpenRepository
        /// and SelectVault: load the registry-named library, resolve one export, call it, then
        /// unload.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr LoadLibrary(string lpFileName);

        /// <summary>
        /// GetProcAddress takes an ANSI export name in Win32, so the name is marshaled as ANSI and
        /// ExactSpelling stops the marshaler from searching for A or W suffixed variants.
        /// </summary>
        [DllImport("kernel32.dll", ExactSpelling = true, CharSet = CharSet.Ansi)]
        public static extern IntPtr GetProcAddress(IntPtr hModule, string procName);

        /// <summary>
        /// Callers ignore the return value; a failed unload does not stop the open or selection
        /// that follows.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool FreeLibrary(IntPtr hModule);

        #endregion

        #region Constructor & Destructor...

        /// <summary>
        /// Constructor, initializes object with a null document repository pointer.
        /// </summary>
        public AmmFacade()
        {
            // Each instance owns its own three COM helpers. BrowseContext and SelectFolder create
            // throwaway instances just to get an m_Svc populated this way for the dialogs.
            m_Stall = new AMStallClass();
            m_MDS = new AMScriptObjectClass();
            m_Svc = new AMServiceProviderClass();

            NoCaseStringsEqualityComparer comparer = new NoCaseStringsEqualityComparer();
            clientArguments = new Dictionary<string, object>(comparer);

            // These three registrations stay for the life of the object. Services_Stop removes
            // only the three GUIDs that Services_Start adds, not these.
            m_Svc.set_Service("{05373712-38F0-11D3-A409-00E0291B82AD}", m_Stall);
            m_Svc.set_Service("{CD0AA9D2-5CE4-41f5-A849-72A1DCF6E393}", m_MDS);
            m_Svc.set_Service("{E045B048-0EF2-11d4-A514-00E0291B82AD}", this);

            m_bMetadataLoaded = false;
        }

        public void Dispose()
        {
            // Runs the shared clean-up and then stops the finalizer from running it a second time.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Explicit disposal and the finalizer take the same path. Services are stopped before the
        /// repository reference is released, because Services_Stop still calls into m_MDS and
        /// m_Stall. The disposed flag turns any later call into a no-op.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposed)
            {
                Services_Stop();

                Release();
            }
            disposed = true;
        }

        /// <summary>
        /// Destructor
        /// </summary>
        ~AmmFacade()
        {
            // Do not re-create Dispose clean-up code here.
            // Calling Dispose(false) is optimal in terms of
            // readability and maintainability.
            Dispose(false);
        }

        #endregion

        /// <summary>
        /// Reverses Services_Start: removes the three service entries that point at this object,
        /// detaches m_MDS from its context before closing it, and clears m_bMetadataLoaded so a
        /// later start reloads metadata for whatever repository is then current.
        /// </summary>
        private void Services_Stop()
        {
            m_Svc.Remove("{8720FA27-8C5F-44C2-A749-9E6BD723E3E4}");
            m_Svc.Remove("{5E3AF902-BD33-11d3-A4B1-00E0291B82AD}");
            m_Svc.Remove("{E3ED00B2-9C11-47D6-A98D-23DBE7A343D7}");

            if (m_MDS != null)
            {
                m_MDS.SetContext(null, 0, null);
                m_bMetadataLoaded = false;

                m_MDS.Close();
            }

            if (m_Stall != null)
            {
                m_Stall.Clean();
            }
        }

        /// <summary>
        /// Accepts any object but casts it to AMDocumentRepository, so a non-repository throws
        /// InvalidCastException while null is accepted. With null, as SelectFolder does, the
        /// services are registered and m_MDS is reset but no metadata is loaded and
        /// m_bMetadataLoaded stays false.
        /// </summary>
        public void Services_Start(object Repository)
        {
            m_rep = (AMDocumentRepository)Repository;

            m_Svc.set_Service("{8720FA27-8C5F-44C2-A749-9E6BD723E3E4}", this);
            m_Svc.set_Service("{5E3AF902-BD33-11d3-A4B1-00E0291B82AD}", this);
            m_Svc.set_Service("{E3ED00B2-9C11-47D6-A98D-23DBE7A343D7}", this);

            if (m_MDS != null)
            {
                if (!m_bMetadataLoaded)
                {
                    // Closing first drops metadata from any earlier context before the new
                    // repository is attached.
                    m_MDS.Close();
                    m_MDS.SetContext(m_rep, 0, m_Svc);

                    // Only a real repository loads metadata; the flag then blocks repeated loads
                    // until Services_Stop clears it.
                    if (m_rep != null)
                    {
                        m_MDS.LoadMetaData();
                        m_bMetadataLoaded = true;
                    }

                    // Leaves m_MDS detached, so each later operation sets its own context and
                    // resets it in its own finally block.
                    m_MDS.SetContext(null, 0, null);    // It is necessary!!
                }
            }

            if (m_Stall != null)
            {
                // Runs on every start, whether or not metadata was loaded.
                m_Stall.Clean();
            }
        }

        #region Parts of Destructor...
        /// <summary>
        /// Releases one reference on the runtime callable wrapper when the argument is a COM
        /// object; null and managed objects are ignored. Assigning the parameter does not reach the
        /// caller's variable, so callers null their own variables after the call.
        /// </summary>
        private static void SafelyReleaseObject(object obj)
        {
            if (obj != null && Marshal.IsComObject(obj))
            {
                Marshal.ReleaseComObject(obj);
                obj = null;
            }
        }
        #endregion

        #region Methods...

        /// <summary>
        /// Asks for one column with distinct values and passes Missing.Value for the optional COM
        /// arguments. The metadata call returns a two-dimensional array indexed [column, row],
        /// which ConvertToOneDimArray flattens; for a result of shape [1, 3] this yields three
        /// strings.
        /// </summary>
        public string[] GetTableSingleColumn(string tableName, string columnName)
        {
            object missing = System.Reflection.Missing.Value;
            return ConvertToOneDimArray(GetTableValues(tableName, missing, missing, new string[] { columnName }, true, missing, missing));
        }

        /// <summary>
        /// Full overload: every argument goes straight to GetTableValues, and the array result
        /// becomes a DataTable whose columns are named from outColumns.
        /// </summary>
        public DataTable GetTableData(
                                                  string tableName,
                                                  object matchColumns,
                                                  object matchValues,
                                                  string[] outColumns,
                                                  bool fDistinct,
                                                  object orderBy,
                                                  object fieldsInfo)
        {
            object o = GetTableValues(tableName, matchColumns, matchValues, outColumns, fDistinct, orderBy, fieldsInfo);
            return ConvertToDataTable(outColumns, o);
        }

        /// <summary>
        /// Short overload that leaves distinct, ordering and field-info as Missing.Value so the COM
        /// call applies its own defaults.
        /// </summary>
        public DataTable GetTableData(
                                                  string tableName,
                                                  object matchColumns,
                                                  object matchValues,
                                                  string[] outColumns)
        {
            object missing = System.Reflection.Missing.Value;
            object o = GetTableValues(tableName, matchColumns, matchValues, outColumns, missing, missing, missing);
            return ConvertToDataTable(outColumns, o);
        }

        /// <summary>
        /// Expects the [column, row] array from GetTableValues; a non-array result gives null. The
        /// row count is GetUpperBound(1) + 1. Example: outColumns {"A","B"} and an array of shape
        /// [2, 4] give four rows, row i holding d[0, i] and d[1, i].
        /// </summary>
        private static DataTable ConvertToDataTable(string[] outColumns, object d)
        {
            if (d.GetType().IsArray)
            {
                int count = ((Array)d).GetUpperBound(1);
                DataTable RESULT = new DataTable();
                foreach (string col in outColumns)
                {
                    RESULT.Columns.Add(col);
                }
                for (int i = 0; i <= count; i++)
                {
                    DataRow row = RESULT.NewRow();
                    // One slot per requested column, so outColumns must be in the same order as
                    // the columns of the returned array.
                    object[] items = new object[outColumns.GetUpperBound(0) + 1];
                    for (int j = 0; j <= outColumns.GetUpperBound(0); j++)
                    {
                        items[j] = ((Array)d).GetValue(j, i);
                    }
                    row.ItemArray = items;
                    RESULT.Rows.Add(row);
                }
                return RESULT;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Null or non-array input returns null. Otherwise it takes column 0 of each row; every
        /// value must be a string or null, because the cast throws InvalidCastException on any
        /// other type.
        /// </summary>
        private static string[] ConvertToOneDimArray(object d)
        {
            if (d == null)
            {
                return null;
            }
            if (d.GetType().IsArray)
            {
                int count = ((Array)d).GetUpperBound(1);
                string[] RESULT = new string[count + 1];
                for (int i = 0; i <= count; i++)
                {
                    RESULT[i] = (string)((Array)d).GetValue(0, i);
                }
                return RESULT;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Gets an entire table (wrapper around IAMMetaData.getTableValues)
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="matchColumns"></param>
        /// <param name="matchValues"></param>
        /// <param name="outColumns"></param>
        /// <param name="fDistinct"></param>
        /// <param name="orderBy"></param>
        /// <param name="fieldsInfo"></param>
        /// <returns></returns>
        public object GetTableValues(string tableName, object matchColumns, object matchValues, string[] outColumns, object fDistinct, object orderBy, object fieldsInfo)
        {
            // Declared outside the try so the finally block can release whatever was obtained
            // before a failure.
            IAEMetaData md = null;
            IASVault vault = null;
            IASTable table = null;
            try
            {
                // Attaches m_MDS to the open repository for this query only; MetaData is read from
                // it right after, and the finally block detaches it again.
                m_MDS.SetContext(m_rep, 0, m_Svc); // It is necessary!!
                md = (IAEMetaData)(m_MDS.MetaData);

                vault = md.Vault;
                try
                {
                    // Any failure to get the named table, for example an unknown name, becomes
                    // ImimpTableNotAvailableException carrying the table name and the original
                    // exception.
                    table = (IASTable)vault.get_Table(tableName);
                }
                catch (Exception e)
                {
                    string message = string.Format(LotusManagerUI.Properties.Resources.Facade_TableNotAvailableError, tableName);
                    log.Error(message, e);
                    throw new ImimpTableNotAvailableException(message, e);
                }
                // GetValues takes its arguments by ref as object, so the string array is passed
                // through a local object variable.
                object outColumnsObj = outColumns;
                return table.GetValues(ref matchColumns, ref matchValues, ref outColumnsObj, ref fDistinct, ref orderBy, ref fieldsInfo);
            }
            catch (Exception)
            {
                log.Debug(LotusManagerUI.Properties.Resources.Facade_UnexpectedError1);
                throw;
            }
            finally
            {
                // Context is reset before the wrappers are released, and they are released in
                // reverse order of acquisition: table, vault, metadata.
                m_MDS.SetContext(null, 0, null);    // It is necessary!!

                SafelyReleaseObject(table);
                table = null;
                SafelyReleaseObject(vault);
                vault = null;
                SafelyReleaseObject(md);
                md = null;
            }
        }

        #endregion

        #region IAMClientApp Members...
        /// <summary>
        /// The client-app callbacks return fixed answers: no command can be executed, and
        /// selection, assistant and reference requests report nothing done.
        /// </summary>
        public bool CanExecuteCommand(object CommandID)
        {
            return false;
        }

        public object ExecuteCommand(object CommandID, object varParam)
        {
            return null;
        }

        /// <summary>
        /// Fixed identifier returned to the host on every call.
        /// </summary>
        public int GetClientID()
        {
            return 16;
        }

        public int GetFeatures()
        {
            // Fixed feature mask returned unchanged to the host.
            return -2096040961;
        }

        public int GetRestrictions(int lFeature)
        {
            return 0;
        }

        public int GetSelection(ref object pvarSelection)
        {
            return 0;
        }

        public object HandleEvent(int lEventID, object varParam)
        {
            return null;
        }

        public int ShowAssistant(int lAssID)
        {
            return 0;
        }

        public int ShowAssistantFile(string bstrFileName)
        {
            return 0;
        }

        public bool ShowReferences(int hParent, object Document)
        {
            return false;
        }

        /// <summary>
        /// TryGetValue leaves RESULT null for an unknown name. A null name makes the dictionary
        /// throw ArgumentNullException, which is swallowed, so the caller also gets null.
        /// </summary>
        public object get_Argument(string Name)
        {
            object RESULT = null;
            try
            {
                clientArguments.TryGetValue(Name, out RESULT);
            }
            catch (System.Exception)
            {
            }
            return RESULT;
        }

        /// <summary>
        /// Every confirmation the host asks for is answered yes, so no confirmation prompt is
        /// needed.
        /// </summary>
        public bool get_Confirmation(int lConfID)
        {
            return true;
        }

        /// <summary>
        /// A null or empty name together with a null value clears all arguments. An empty name with
        /// a value stores it under the "" key, while a null name with a value throws inside the
        /// dictionary and is silently ignored.
        /// </summary>
        public void set_Argument(string Name, object pvarResult)
        {
            try
            {
                if (String.IsNullOrEmpty(Name) && pvarResult == null)
                {
                    clientArguments.Clear();
                }
                else
                {
                    clientArguments[Name] = pvarResult;
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Confirmation results from the host are discarded.
        /// </summary>
        public void set_Confirmation(int lConfID, bool pvbResult)
        {
        }

        #endregion

        #region IAMImportHost2 Members

        /// <summary>
        /// Returns false for every file and does not look at the path.
        /// </summary>
        public bool BeforeImportFile(string filePathName)
        {
            return false;
        }

        #endregion

        #region IAMImportHost Members

        /// <summary>
        /// Called while ImportFiles runs. It scans _emailList for a valid item whose PathName
        /// equals the file path ignoring case, returns that item's DocTypeName, and copies its
        /// Arguments into clientArguments. Outside Batch_ImportFiles _emailList is null; the
        /// NullReferenceException is swallowed and "" is returned.
        /// </summary>
        public string DocTypeMapping(string filePathName)
        {
            String RESULT = "";
            try
            {
                foreach (EmailMessage m in _emailList)
                {
                    // The loop keeps the item count in i and walks pos from 0 to i - 1.
                    for (int i = m.Items.Count, pos = 0; pos < i; pos++)
                    {
                        EmailItem e = m.Items[pos];
                        if (e.IsValid && String.Compare(filePathName, e.PathName, true) == 0)
                        {
                            RESULT = e.DocTypeName;
                            try
                            {
                                foreach (KeyValuePair<string, object> pv in e.Arguments)
                                {
                                    // Arguments are added or overwritten by key and never cleared
                                    // here, so keys from earlier files stay visible to the host
                                    // unless a later item overwrites them.
                                    clientArguments[pv.Key] = pv.Value;
                                }
                            }
                            catch (System.Exception)
                            {
                            }
                            // The break ends only the current message's item loop; later messages
                            // are still scanned, so if the same path appears in several messages
                            // the last match sets the result and arguments.
                            break;
                        }
                    }
                }
            }
            catch (System.Exception)
            {
            }
            return RESULT;
        }

        /// <summary>
        /// Returns the overwriteFlags that control how files are skipped during import. 
        /// And returns the FSObject that should be overwritten (internal doc).
        /// </summary>
        /// <param name="overwritePathName">path of the file (external) at import time.</param>
        /// <param name="overwriteDoc">A reference to the document! Should be modified if needed.</param>
        /// <param name="overwriteFlags">CheckOut/Export/...?</param>
        /// <param name="comments">info messages that should be presented to user (beginning of operation)</param>
        public void OverwriteBehavior(string overwritePathName, object overwriteDoc, ref int overwriteFlags, out string comments)
        {
            // Overwrite the document - no CheckOut/Export etc...
            overwriteFlags = 0;
            // The host gets no comment text to show.
            comments = "";

            // The document handed over by the host is not used, so its wrapper is released at
            // once; the assignment below only clears the local parameter.
            SafelyReleaseObject(overwriteDoc);
            overwriteDoc = null;
        }

        /// <summary>
        /// Modifies the import behavior.
        /// </summary>
        /// <param name="amifFlags">Use the * combinations * of the AMIF flags to define the behavior.</param>
        /// <param name="docsPerTransaction">Number of documents per transaction.</param>
        public void ImportOptions(ref int amifFlags, ref int docsPerTransaction)
        {
            // ORs a fixed flag mask into whatever flags the host already set, so those flags stay
            // on; docsPerTransaction is left as the host passed it.
            amifFlags |= 1073742348;
        }

        /// <summary>
        /// The remaining import and view members are empty, except Init, which only releases what
        /// it is given; host calls to them have no effect.
        /// </summary>
        public void CancelOperation(bool Cancel)
        {
        }

        public void CreateThumbnail(string FileName, string OutName, string FileID, string FormatInfo, int cx, int cy, int Style)
        {
        }

        public void Init(int ParentWnd, object AMServices)
        {
            // The services object from the host is not kept; its wrapper is released immediately.
            SafelyReleaseObject(AMServices);
            AMServices = null;
        }

        public void LastError()
        {
        }

        public void Print(string FileName, int Flags, string FormatInfo, string FileID, string RedFile)
        {
        }

        public void PrintPreview(string FileName, string FormatInfo, string FileID, string RedFile)
        {
        }

        #endregion

        #region Non-core...

        /// <summary>
        /// Check If Vault Exists
        /// </summary>
        /// <param name="serverName"></param>
        /// <param name="datastoreName"></param>
        /// <param name="vaultName"></param>
        /// <returns></returns>
        public static bool VaultExists(string serverName, string datastoreName, string vaultName)
        {
            // Returns true only if a repository instance can be created and the vault opened and
            // closed again. ImimpEdmServerNotAvailableException from instance creation is logged
            // and rethrown; any other failure, such as an unknown datastore or vault, is logged
            // and returns false. The instance is released in the finally block.
            bool RESULT = false;
            AMDocumentRepository rep = null;
            try
            {
                rep = HelperCreateInstance(serverName);
#pragma warning disable IDE0059 // Unnecessary assignment of a value
                object cookie = null;
#pragma warning restore IDE0059 // Unnecessary assignment of a value
                // Opens with a null cookie in protected transaction mode and closes at once with
                // false, so the probe leaves no open session behind.
                rep.OpenRepository(datastoreName, vaultName, ref cookie, null, true, null, TRANSACTIONMODE.TM_PROTECTED, null);
                rep.CloseRepository(false);
                RESULT = true;
            }
            catch (ImimpEdmServerNotAvailableException)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_EdmServerNotAvailableError1);
                throw;
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_UnexpectedError2, e);
            }
            finally
            {
                SafelyReleaseObject(rep);
            }
            return RESULT;
        }

		/// <summary>
		/// Drops the repository wrapper and clears the field without closing the repository;
		/// CloseVault closes first and then calls this.
		/// </summary>
		private void Release()
		{
			if (m_rep != null)
			{
				if (Marshal.IsComObject(m_rep))
				{
					Marshal.ReleaseComObject(m_rep);
				}
				m_rep = null;
			}
		}

		/// <summary>
		/// A null, empty or "local" machine name, in any letter case, creates the repository in
		/// this process; any other name creates the class from its CLSID on that machine with
		/// throwOnError set. Any creation failure becomes ImimpEdmServerNotAvailableException
		/// naming the machine, for example when the server is unreachable.
		/// </summary>
		private static AMDocumentRepository HelperCreateInstance(string Machine)
		{
            AMDocumentRepository RESULT = null;
			try
			{
				if (string.IsNullOrEmpty(Machine) || (Machine.ToLowerInvariant() == "local"))
				{
					// Local machine
					RESULT = new AMDocumentRepositoryClass();
				}
				else
				{
					// Remote machine
					RESULT = Activator.CreateInstance(System.Type.GetTypeFromCLSID(
                            new Guid("87cb6c00-B4AD-11d0-A75C-002018345407"), Machine, true)) as AMDocumentRepository;
				}
			}
			catch (Exception)
			{
				// Server not running or machine not reachable
                throw new ImimpEdmServerNotAvailableException(string.Format(LotusManagerUI.Properties.Resources.Facade_EdmServerNotAvailableError2, Machine));
			}
			return RESULT;
		}

		/// <summary>
		/// Opens m_rep, then runs the native authentication check unless the machine, datastore and
		/// vault triple is already in checkedContexts. A nonzero result releases m_rep and sets it
		/// to null, so the caller ends up with no repository instead of an exception. Any exception
		/// during the check, such as a missing registry key making subKey null, is swallowed, and
		/// the open stands without being recorded.
		/// </summary>
		private void HelperOpenRepository(string machineName, string datastoreName, string vaultName)
		{
            object cookie = null;
            m_rep.OpenRepository(datastoreName, vaultName, ref cookie, null, true, null, TRANSACTIONMODE.TM_PROTECTED, null);

            bool bContextChecked = false;
            foreach (CheckedContext ctx in checkedContexts)
            {
                if (String.Compare(ctx.machineName, machineName, true) == 0 && String.Compare(ctx.datastoreName, datastoreName, true) == 0
                    && String.Compare(ctx.vaultName, vaultName, true) == 0)
                {
                    bContextChecked = true;
                    break;
                }
            }
            if (!bContextChecked)
            {
                try
                {
                    IntPtr h_V = IntPtr.Zero;
                    using (RegistryKey subKey = Registry.LocalMachine.OpenSubKey(reg_AmVault_AmVaultLink, false))
                    {
                        // The default value of the registry key is used as the library path.
                        h_V = LoadLibrary(subKey.GetValue("").ToString());
                    }

                    if (IntPtr.Zero != h_V)
                    {
                        // When the export is missing, no check runs and nothing is recorded, but
                        // the library is still freed below.
                        IntPtr h_p = GetProcAddress(h_V, "CheckVaultAuthentication");
                        if (IntPtr.Zero != h_p)
                        {
                            // Wraps the raw export address in the NativeInvoker delegate so it can
                            // be called from managed code.
                            NativeInvoker pdd = Marshal.GetDelegateForFunctionPointer(h_p, typeof(NativeInvoker)) as NativeInvoker;

                            // 0 means the vault passed; the parent window argument is 0.
                            if (pdd.Invoke(m_rep, 0) != 0)
                            {
                                SafelyReleaseObject(m_rep);
                                m_rep = null;
                            }

                            // Only a repository that passed is recorded, so later opens of the
                            // same triple skip the native check.
                            if (m_rep != null)
                            {
                                checkedContexts.Add(new CheckedContext(machineName, datastoreName, vaultName));
                            }
                        }
                        FreeLibrary(h_V);
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Without a work area this is the plain open. With one, it opens the main vault, looks the
        /// work package up by display name, reads its ID, then closes and reopens through
        /// OpenRepositoryEx bound to that ID. An unknown name is logged and raised as
        /// ImimpWorkareaNotAvailableException.
        /// </summary>
        private void HelperOpenRepository(string machineName, string datastoreName, string vaultName, string workAreaName)
        {
            if (String.IsNullOrEmpty(workAreaName))
            {
                HelperOpenRepository(machineName, datastoreName, vaultName);
                return;
            }

            AMTableViewROCollection wps = null;
            AMWorkPackage wp = null;
            try
            {
                // This call can leave m_rep null after a failed authentication check, so the
                // SubWorkPackages access below would then throw.
                HelperOpenRepository(machineName, datastoreName, vaultName);

                // Query for the WP and open
                wps = m_rep.SubWorkPackages;
                // The collection's Item takes its key by ref as object, so the name is boxed into
                // a local.
                object key = workAreaName;
                object wp_id;
                try
                {
                    wp = wps.Item(ref key) as AMWorkPackage;
                }
                catch (Exception e)
                {
                    // No such work area
                    log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_WorkAreaNotAvailableError, workAreaName), e);
                    throw new ImimpWorkareaNotAvailableException(String.Format(LotusManagerUI.Properties.Resources.Facade_WorkAreaNotAvailableError, workAreaName));
                }

                wp_id = wp.ID;

                IAMDocumentRepository11 rp = m_rep as IAMDocumentRepository11;
                // The work package collection and object are released before the repository is
                // closed and reopened; the finally block then finds them null and does nothing
                // more.
                SafelyReleaseObject(wps);
                wps = null;
                SafelyReleaseObject(wp);
                wp = null;

                rp.CloseRepository(false);
                // The reopen passes Missing.Value as the cookie, unlike the first open which
                // passes null.
                object cookie = System.Reflection.Missing.Value;
                rp.OpenRepositoryEx(datastoreName, vaultName, ref cookie, ref wp_id, false, null, TRANSACTIONMODE.TM_PROTECTED, null);
            }
            finally
            {
                // Covers the exception paths, where wp or wps can still hold a wrapper.
                SafelyReleaseObject(wp);
                SafelyReleaseObject(wps);
            }
        }

        /// <summary>
        /// An already open vault is stopped and closed first, which also runs Release. Creation
        /// runs only when server, datastore and vault names are all non-empty; otherwise the facade
        /// is left disconnected without an error. If the native check fails, m_rep becomes null,
        /// IsWimOff logs and returns false, Services_Start(null) registers services without
        /// metadata, and the method returns normally with IsVaultConnected false.
        /// </summary>
        public void OpenVault(string serverName, string datastoreName, string vaultName, string workAreaName)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            if (m_rep != null)
            {
                Services_Stop();
                CloseVault();
            }

            try
            {
                if (!string.IsNullOrEmpty(serverName) && !string.IsNullOrEmpty(datastoreName) && !string.IsNullOrEmpty(vaultName))
                {
                    m_rep = HelperCreateInstance(serverName);
                    HelperOpenRepository(serverName, datastoreName, vaultName, workAreaName);
                    m_WimOFF = this.IsWimOff();
                    Services_Start(m_rep);
                }
            }
            catch (ImimpEdmServerNotAvailableException e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_OpenVaultError, e);
                throw;
            }
            catch (Exception e)
            {
                Release();
                log.Error(LotusManagerUI.Properties.Resources.Facade_OpenVaultError, e);
                throw new ImimpException(LotusManagerUI.Properties.Resources.Facade_CannotOpenRepositoryError, e);
            }
        }

        /// <summary>
        /// Only checks the field; it does not contact the server.
        /// </summary>
        public bool IsVaultConnected()
        {
            if (m_rep == null)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reports the repository's RequireChangeThroughSubWP flag. It needs an open vault, since
        /// m_rep is used without a null check.
        /// </summary>
        public bool IsMainAreaRO()
        {
            if (disposed)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_IsROError);
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            return m_rep.RequireChangeThroughSubWP;
        }

        /// <summary>
        /// Closes with CloseRepository(true) and then always releases the wrapper, because the
        /// finally block also runs after the return inside try. A failed close is logged as a
        /// warning and not rethrown, so m_rep is null afterwards either way.
        /// </summary>
        public void CloseVault()
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            if (m_rep == null)
            {
                return;
            }
            try
            {
                m_rep.CloseRepository(true);
                return;
            }
            catch (Exception e)
            {
                log.Warn(LotusManagerUI.Properties.Resources.Facade_CannotCloseRepositoryError, e);
            }
            finally
            {
                Release();
            }
        }

        /// <summary>
        /// Stops services, reopens the repository with the given flag and restarts services, which
        /// reloads metadata because Services_Stop cleared m_bMetadataLoaded. Failures are only
        /// logged: the warning text depends on bCommit, and if m_rep.ReOpen throws, Services_Start
        /// is skipped and the services stay stopped.
        /// </summary>
        public void ReOpen(bool bCommit)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            try
            {
                this.Services_Stop();
                m_rep.ReOpen(bCommit);
                this.Services_Start(m_rep);
            }
            catch (Exception e)
            {
                if (bCommit)
                {
                    log.Warn(LotusManagerUI.Properties.Resources.Facade_TransCommitError, e);
                }
                else
                {
                    log.Warn(LotusManagerUI.Properties.Resources.Facade_TransRevokeError, e);
                }
            }
        }

        /// <summary>
        /// Builds the data path from the server's DefaultDataPath by replacing "%s" with the
        /// datastore name, for example "D:\data\%s" with "V1" gives "D:\data\V1". If that comes out
        /// empty, a fixed folder under C: plus the name is used. The same path is passed for both
        /// path arguments.
        /// </summary>
        private void HelperCreateDataStore(string Name)
        {
            DAMServer iamServer = null;
            try
            {
                iamServer = m_rep.AMServer;

                string path = iamServer.DefaultDataPath.Replace("%s", Name);
                if (path.Length == 0)
                {
                    path = @"C:\amvaults\" + Name;
                }

                iamServer.CreateHypertrieveDataStore(Name, path, path, "");
            }
            finally
            {
                SafelyReleaseObject(iamServer);
            }
        }

        /// <summary>
        /// Loads the file into an environment UI object, recreates that environment inside m_rep
        /// and reopens. If the repository exposes IAMWorkIsolationMode, the work isolation mode is
        /// then set and the repository reopened again; a file that fails to load or apply throws
        /// out of this method.
        /// </summary>
        private void HelperImportMetFile(string metfileName)
        {
            AMEnvironmentUI envui = null;
            try
            {
                envui = new AMEnvironmentUIClass();
                envui.Load(metfileName);
                envui.ReCreateEnvironmentInVault(m_rep);
                m_rep.ReOpen(true);	// Mandatory
                IAMWorkIsolationMode wim = m_rep as IAMWorkIsolationMode;
                if (wim != null)
                {
                    bool bTeam = IsTeamWork();
                    bool bWim = false;
                    // For team-work repositories bWim stays false, so the mode is forced off
                    // regardless of the file.
                    if (bTeam != true)    // Impossible to change WIM through environment.mef
                    {
                        // The WIM value is read only when the environment object also exposes
                        // IAMImportConfiguration; otherwise bWim stays false.
                        var config_env = envui as IAMImportConfiguration;
                        if (config_env != null)
                        {
                            config_env.LoadFile(metfileName);
                            bWim = config_env.WIM;
                        }
                    }
                    wim.WorkIsolationMode = bWim;
                    m_rep.ReOpen(true);	// Mandatory again!
                }
            }
            finally
            {
                SafelyReleaseObject(envui);
                envui = null;
            }
        }

        /// <summary>
        /// TeamWork interpretation
        /// </summary>
        /// <returns></returns>
        private bool IsTeamWork()
        {
            // A repository counts as team work when the second character of its PatchCode is 'T'.
            // Example: "5T1" gives true and "" gives false.
            string patchStr = (m_rep as IAMDocumentRepository2).PatchCode;
            bool fTeamWork = false;
            if (patchStr.Length > 0
            && patchStr[1] == 'T')
            {
                fTeamWork = true;
            }
            return fTeamWork;
        }

        /// <summary>
        /// Arguments are validated in order: disposed state, vault name, met file name, then that
        /// the met file exists. It then creates the instance, creates the datastore, opens the
        /// vault, reopens, turns UseAMFS off and imports the met file. It returns true or throws,
        /// never false. Services_Start is not called, so m_MDS has no metadata until OpenVault or
        /// ReOpen runs.
        /// </summary>
        public bool CreateVault(string serverName, string datastoreName, string vaultName, string metfileName)
        {
            bool RESULT = false;
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            if (vaultName == null)
            {
                throw new ArgumentNullException("vaultName");
            }
            if (vaultName.Length < 1)
            {
                throw new ArgumentException(LotusManagerUI.Properties.Resources.Facade_VaultNameError, "vaultName");
            }
            if (metfileName == null)
            {
                throw new ArgumentNullException("metfileName");
            }
            if (metfileName.Length < 1)
            {
                throw new ArgumentException(LotusManagerUI.Properties.Resources.Facade_MetFilenameError, "metfileName");
            }
            if (!System.IO.File.Exists(metfileName))
            {
                // The exception carries an empty message and the file name.
                throw new FileNotFoundException("", metfileName);
            }
            try
            {
                m_rep = HelperCreateInstance(serverName);
                HelperCreateDataStore(datastoreName);
                // If the native check fails here m_rep becomes null, the ReOpen below throws, and
                // the failure surfaces as the wrapped ImimpException.
                HelperOpenRepository(serverName, datastoreName, vaultName);
                m_rep.ReOpen(true);	// mandatory
                (m_rep as IAMBFAManagement).UseAMFS = false;
                HelperImportMetFile(metfileName);

                RESULT = true;
            }
            catch (ImimpEdmServerNotAvailableException e)
            {
                log.Error("CreateVault: " + LotusManagerUI.Properties.Resources.Facade_EdmServerNotAvailableError1, e);
                throw;
            }
            catch (Exception e)
            {
                string message = string.Format(LotusManagerUI.Properties.Resources.Facade_VaultCreateError, serverName, vaultName);
                log.Error(message, e);
                throw new ImimpException(message, e);
            }
            return RESULT;
        }

        /// <summary>
        /// Creates a baseline and sets its display name and comment. The finally block reopens the
        /// repository with RESULT, so success reopens with true and a failure with false, and
        /// errors from that reopen are ignored. A failure is raised as
        /// ImimpBaselineCreationException.
        /// </summary>
        public bool NewBaseline(string Name, string Comment)
        {
            log.DebugFormat(LotusManagerUI.Properties.Resources.Facade_NewBaselineMsg, Name, Comment);

            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            // Related to total success or Failure.
            bool RESULT = false;

            AMBaseline bs = null;
            try
            {
                bs = m_rep.NewBaseline();
                bs.DisplayName = Name;
                bs.Comments = Comment;
                RESULT = true;
            }
            catch (Exception e)
            {
                // Baseline creation failure (internal error)
                string message = String.Format(LotusManagerUI.Properties.Resources.Facade_NewBaselineError, Name, Comment);
                log.Error(message, e);
                throw new ImimpBaselineCreationException(message, e);
            }
            finally
            {
                SafelyReleaseObject(bs);
                bs = null;

                // Transaction always aborted by Baseline-InProgress
                // --> always perform this call (either 'abort' or 'commit')
                try
                {
                    // Errors here are swallowed so they cannot mask the baseline outcome.
                    m_rep.ReOpen(RESULT);
                }
                catch
                {
                }
            }

            if (RESULT)
            {
                // Only the success path waits, blocking the calling thread for 5000 ms before
                // returning.
                System.Threading.Thread.Sleep(5000);
            }

            return RESULT;
        }

        /// <summary>
        /// Any failure, including an unknown ID or no open vault, gives "" rather than an
        /// exception.
        /// </summary>
        public string GetPathFromID(string ID)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            try
            {
                return m_rep.IDToPath(ID);
            }
            catch
            {
            }
            return "";
        }

        /// <summary>
        /// Mirrors GetPathFromID: returns the ID for a vault path, or "" on any failure.
        /// </summary>
        public string GetIDFromPath(string DocPath)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            IAMFSObject fs = null;
            try
            {
                return m_rep.PathToID(DocPath);
            }
            catch
            {
            }
            finally
            {
                SafelyReleaseObject(fs);
                fs = null;
            }
            return "";
        }

        /// <summary>
        /// Returns true only for an existing document; a folder at that path gives false.
        /// </summary>
        public bool DocumentExists(string DocPath)
        {
            bool RESULT = false;
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            IAMFSObject fs = null;
            try
            {
                // Get IAMFSObject by external path
                string ID = m_rep.PathToID(DocPath);
                fs = m_rep.GetFSObject(ID);

                RESULT = !fs.IsFolder;
            }
            catch (COMException e)
            {
                // Only this one HRESULT is treated as the path not existing and leaves RESULT
                // false. Other COM errors are logged and rethrown, and non-COM exceptions, such as
                // with no open vault, are not caught here.
                if (e.ErrorCode != unchecked((int)0x80041002))
                {
                    log.Error(LotusManagerUI.Properties.Resources.Facade_DocumExistsError, e);
                    throw;
                }
            }
            finally
            {
                SafelyReleaseObject(fs);
                fs = null;
            }
            return (RESULT);
        }

        /// <summary>
        /// A name of the form "Set.Name" is split at dots: "Title" reads Custom/Title, "Doc.Rev"
        /// reads Doc/Rev, and "a.b.c" reads a/b with the rest ignored. Folders, unknown paths and
        /// any failure return null.
        /// </summary>
        public object DocumentProperty(string DocPath, string propName)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            string category = "Custom";
            IAMFSObject fs = null;
            AMPropertyCollection amprops = null;
            try
            {
                string[] parts = propName.Split('.');
                if (parts.Length > 1)
                {
                    category = parts[0];
                    propName = parts[1];
                }
                // Get IAMFSObject by path
                string theID = m_rep.PathToID(DocPath);
                fs = m_rep.GetFSObject(theID);

                if (!fs.IsFolder)
                {
                    // Load properties from category we want.
                    amprops = ((IAMDocument)fs).LoadProperties(category);

                    // The value is read before the finally block releases the property collection
                    // and the document.
                    return GetProperty(amprops, propName);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(fs);
                fs = null;

                SafelyReleaseObject(amprops);
                amprops = null;
            }
            return null;
        }

        /// <summary>
        /// Does nothing when the root folder does not exist or the list is null or empty. It builds
        /// a selection of top-level entries below the root, runs the folder UI's ImportFiles on the
        /// vault root with this object as host, then maps the import report back onto the items as
        /// DocIDs.
        /// </summary>
        public void Batch_ImportFiles(string rootImportFolder, IList<EmailMessage> emailList)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            if (!Directory.Exists(rootImportFolder) || emailList == null || emailList.Count == 0)
            {
                return;
            }
            try
            {
                // Distinct entries, compared by ArrayList.Contains with exact string equality, so
                // two spellings differing only in letter case are both kept.
                ArrayList arraySelection = new ArrayList();
                int rootFolderLength = rootImportFolder.Length;

                //
                // Build a list of how bulkering should begin - ImportFiles method is pretty complex, so we are helping it a little bit!
                //
                foreach (EmailMessage m in emailList)
                {
                    for (int i = m.Items.Count, pos = 0; pos < i; pos++)
                    {
                        EmailItem e = m.Items[pos];
                        if (e.IsValid)
                        {
                            string fileOrFolderPath = e.PathName;
                            // Each item is reduced to its first path element below
                            // rootImportFolder, so the import receives whole per-message folders
                            // rather than single files. Example: root "C:\tmp" (length 6) and item
                            // "C:\tmp\msg1\a.txt". The search for '\' starts at 7 and finds 11,
                            // which yields "C:\tmp\msg1". An item lying directly in the root has
                            // no further separator and is kept as the full file path.
                            int idx = fileOrFolderPath.IndexOf(Path.DirectorySeparatorChar, rootFolderLength + 1);
                            if (-1 != idx)
                            {
                                fileOrFolderPath = fileOrFolderPath.Substring(0, idx);
                            }
                            if (!arraySelection.Contains(fileOrFolderPath))
                            {
                                // Only entries that exist on disk at this moment are added to the
                                // selection.
                                if (Directory.Exists(fileOrFolderPath) || System.IO.File.Exists(fileOrFolderPath))
                                {
                                    arraySelection.Add(fileOrFolderPath);
                                }
                            }
                        }
                    }
                }

                // Declared outside the inner try so the clean-up after it can release whatever was
                // created before a failure.
                object newObjs = null;
                IAMFolder folder = null;
                IAMEdmUIPersist pers = null;
                IAMEdmUINew newCom = null;

                // Importing will change active menus and others
                // So store the original state of the window, and restore it about at the end
                try
                {
                    // pers and newCom are two interfaces on the same folder UI object. The
                    // metadata context is attached to the root folder before Init, and both get
                    // m_Svc, through which the import reaches this object's callbacks.
                    pers = new AMFolderUIClass();
                    newCom = pers as IAMEdmUINew;
                    folder = m_rep.Root;
                    m_MDS.SetContext(folder, GetDesktopWindow().ToInt32(), m_Svc);
                    pers.Init(folder, m_Svc);

                    // Fixed option mask and 30 passed to SetOptions before the import starts.
                    int options = 1073742350;
                    newCom.SetOptions(options, 30);

                    // ImportFiles takes the selection by ref as an object holding a string array.
                    object selection = arraySelection.ToArray(typeof(string));
                    // _emailList is set only for the duration of ImportFiles. If ImportFiles
                    // throws, the reset below is skipped and _emailList keeps referring to this
                    // list afterwards.
                    _emailList = emailList;
                    newCom.ImportFiles(GetDesktopWindow().ToInt32(), ref selection, "");
                    _emailList = null;

                    // retrieve opreration results
                    newObjs = newCom.LastResult;
                }
                catch (Exception e)
                {
                    string message = e.Message; // Avoid compiler warning!
                }
                // This clean-up runs after both success and failure. Init(null, null) detaches the
                // UI object from the folder before its wrapper is released.
                m_MDS.SetContext(null, GetDesktopWindow().ToInt32(), m_Svc);
                if (pers != null)
                {
                    pers.Init(null, null);
                }
                SafelyReleaseObject(newCom);
                newCom = null;
                SafelyReleaseObject(pers);
                pers = null;
                SafelyReleaseObject(folder);
                folder = null;
                // Restores client and non-client visual styles after the COM UI has run; the
                // static dialog helpers below end the same way.
                Application.VisualStyleState = System.Windows.Forms.VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled;

                //
                // Assign DocIDs (it is better to exploit the ImportFiles report - maybe the conflict resolution policy may rename the 'target file'!!!)
                //
                if (newObjs != null && newObjs.GetType().IsArray)
                {
                    // The report is indexed [field, row]: field 0 is the external path, 1 a root
                    // category int, 2 the internal file ID and 3 the internal name, which is read
                    // but not used. Rows with a negative category or an empty path or ID are
                    // skipped.
                    Array vals = newObjs as Array;
                    int iMaxRow = vals.GetUpperBound(1);
                    for (int i = 0; i <= iMaxRow; i++)
                    {
                        object val_1 = vals.GetValue(0, i);
                        string val_extFilePath = val_1 != null ? val_1.ToString() : "";

                        // The category is unboxed directly to int, so it must arrive as a boxed
                        // int.
                        int rootCategory = (int)vals.GetValue(1, i);
                        object val_2 = vals.GetValue(2, i);
                        string val_intFileID = val_2 != null ? val_2.ToString() : "";
                        object val_3 = vals.GetValue(3, i);
                        string val_intFileName = val_3 != null ? val_3.ToString() : "";

                        if (rootCategory >= 0 && !String.IsNullOrEmpty(val_extFilePath) && !String.IsNullOrEmpty(val_intFileID))
                        {
                            foreach (EmailMessage m in emailList)
                            {
                                for (int i2 = m.Items.Count, pos2 = 0; pos2 < i2; pos2++)
                                {
                                    EmailItem e = m.Items[pos2];
                                    // Matched ignoring case. The break ends only this message's
                                    // item loop, so the same path in several messages gets the ID
                                    // in each of them.
                                    if (e.IsValid && (String.Compare(val_extFilePath, e.PathName, true) == 0))
                                    {
                                        e.DocID = val_intFileID;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Something important went wrong
                string message = e.Message; // Avoid compiler warning!
                // Rethrows unchanged; the message variable is only read.
                throw;
            }
        }

        /// <summary>
        /// For each valid item with a DocID, loads the document and applies its properties through
        /// SetProperties2. A duplicate-name COM error renames the document with a numeric suffix
        /// and retries. Each item's failure is swallowed, and its document is released before the
        /// next item.
        /// </summary>
        public void Batch_SetProperties(List<EmailMessage> emailList)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            if (emailList == null || emailList.Count == 0)
            {
                return;
            }

            //
            // Assign Metadata
            //
            foreach (EmailMessage m in emailList)
            {
                for (int i = m.Items.Count, pos = 0; pos < i; pos++)
                {
                    EmailItem e = m.Items[pos];
                    if (e.IsValid && !String.IsNullOrEmpty(e.DocID))
                    {
                        AMDocument doc = null;
                        try
                        {
                            doc = m_rep.GetFSObject(e.DocID) as AMDocument;

                            // Set Document properties (Store Custom properties)
                            string docDisplayName = doc.DisplayName;
                            // k is both the retry counter and the next suffix to try. Example:
                            // "Report.pdf" clashes, so the rename sets "Report (2).pdf"; the loop
                            // then increments k to 3 and calls SetProperties2 again. A
                            // COMException with any other code is ignored and SetProperties2 is
                            // simply retried with the next k, up to 99.
                            for (int k = 2; k < 100; k++)
                            {
                                try
                                {
                                    SetProperties2(doc, e.Properties);
                                    break;
                                }
                                catch (COMException ce)
                                {
                                    // Only this HRESULT starts the renaming.
                                    if (ce.ErrorCode == unchecked((int)0x8004201F))
                                    {
                                        #region Duplicated file name...

                                        // Calculate an alternate name with numerical suffix
                                        string stem = Path.GetFileNameWithoutExtension(docDisplayName);
                                        int idxLPAR = stem.LastIndexOf('(');
                                        if (-1 != idxLPAR
                                            && ')' == stem[stem.Length - 1])
                                        {
                                            // An existing "(n)" suffix moves the counter on.
                                            // Example: "Report (4).pdf" sets k to 5 and resets the
                                            // base to "Report.pdf", so the next name tried is
                                            // "Report (5).pdf". Non-numeric text inside the
                                            // parentheses throws FormatException, which ends this
                                            // item through the outer catch.
                                            k = Convert.ToInt32(stem.Substring(idxLPAR + 1, stem.Length - idxLPAR - 2)) + 1;
                                            docDisplayName = stem.Substring(0, idxLPAR).TrimEnd() + Path.GetExtension(docDisplayName);
                                        }

                                        // Repeat until succes!
                                        do
                                        {
                                            try
                                            {
                                                // Each attempt builds stem, space, "(k)" and the
                                                // original extension from the current base name.
                                                doc.DisplayName = String.Format("{0} ({1}){2}",
                                                    Path.GetFileNameWithoutExtension(docDisplayName), k, Path.GetExtension(docDisplayName));
                                                break;
                                            }
                                            catch (COMException ce2)
                                            {
                                                // A clash moves on to the next k; any other COM
                                                // error stops the renaming and returns to the retry
                                                // loop.
                                                if (ce2.ErrorCode == unchecked((int)0x8004201F))
                                                {
                                                    k++;
                                                    continue;
                                                }
                                                break;
                                            }
                                        } while (k < 100);

                                        #endregion
                                    }
                                }
                            }
                        }
                        catch (Exception e2)
                        {
                            // The item is skipped without logging and the loop continues with the
                            // next item.
                            string message = e2.Message; // Avoid compiler warning!
                            // Just for debug purposes
                        }
                        // Runs whether or not the item failed.
                        SafelyReleaseObject(doc);
                        doc = null;
                    }
                }
            }
        }

        /// <summary>
        /// Links each message's first item, the parent, to its other items through the given
        /// reference type. Nothing happens for an empty type name or an empty list. Existing
        /// outgoing references of that type on the parent are deleted first, then one reference is
        /// created per child that has a DocID.
        /// </summary>
        public void Batch_CreateReferences(List<EmailMessage> emailList, string attachmentDocRefName)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            if (String.IsNullOrEmpty(attachmentDocRefName) || emailList == null || emailList.Count == 0)
            {
                return;
            }

            // Length of the temporary folder path, used below to cut item paths down to the part
            // after that folder.
            FileStorage oStorageService = new FileStorage();
            int nLen = oStorageService.GetTempFolder(null).Length;

            // m_MDS viewed as the reference event interface; the event calls are made only when
            // metadata is loaded and each is wrapped in its own try.
            IAMDocCADLinkEvents docLink = m_MDS as IAMDocCADLinkEvents;
            AMDocRefType reft = null;
#pragma warning disable IDE0059 // Unnecessary assignment of a value
            AMEDMEnvironment env = null;
#pragma warning restore IDE0059 // Unnecessary assignment of a value
            AMTableViewCollection refnames = null;
            try
            {
                env = m_rep.Environment;
                refnames = env.DocRefTypes;
                object key = attachmentDocRefName;
                // When the type is not found the error is logged and reft stays null; CreateDocRef
                // then looks the type up by name again for each child and logs its own failure.
                reft = refnames.Item(ref key) as AMDocRefType;
            }
            catch (Exception)
            {
                log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_RefTypeNotDefinedMsg, attachmentDocRefName));
            }
            // The environment and collection are released right after the lookup; only reft is
            // kept until every message is done.
            SafelyReleaseObject(env);
            env = null;
            SafelyReleaseObject(refnames);
            refnames = null;

            foreach (EmailMessage m in emailList)
            {
                int iN = m.Items.Count;
                // A message needs a parent plus at least one child, and the parent Items[0] must
                // have a DocID. Example: three items with Items[0].DocID set link the parent to
                // Items[1] and Items[2].
                if (1 < iN && !String.IsNullOrEmpty(m.Items[0].DocID))
                {
                    bool has_valid_items = false;
                    // The validity scan includes the parent item; one valid item anywhere in the
                    // message is enough.
                    for (int i = 0; i < iN; i++)
                    {
                        if (m.Items[i].IsValid)
                        {
                            has_valid_items = true;
                            break;
                        }
                    }
                    if (has_valid_items)
                    {
                        AMDocument doc = null;
                        AMDocRef dref = null;
                        AMTableViewCollection refs = null;
                        try
                        {
                            doc = m_rep.GetFSObject(m.Items[0].DocID) as AMDocument;
                            if (m_bMetadataLoaded)
                            {
                                try
                                {
                                    // Starts the event sequence Initialize, Before,
                                    // OnUpdateReference per child, then After and Terminate, with
                                    // the metadata context set to the parent document.
                                    m_MDS.SetContext(doc, GetDesktopWindow().ToInt32(), m_Svc);
                                    docLink.InitializeUpdateReferences(false);
                                    docLink.BeforeUpdateReferences(false);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            // IDs are collected in a first pass and deleted in a second, so the
                            // indexed walk over refs is not disturbed by deletions.
                            ArrayList oldRefIDs = new ArrayList();
                            // Only outgoing references of the looked-up type are replaced;
                            // references of other types on the parent stay.
                            refs = doc.OutgoingDocRefs(reft, false);
                            for (int i = 0; i < refs.Count(); i++)
                            {
                                object key = i;
                                dref = refs.Item(ref key) as AMDocRef;
                                if (dref != null)
                                {
                                    oldRefIDs.Add(dref.ID);
                                }
                                SafelyReleaseObject(dref);
                                dref = null;
                            }
                            foreach (string _id in oldRefIDs)
                            {
                                doc.DeleteOutGoingDocRefWithID(_id);
                            }

                            for (int i = 1; i < iN; i++)
                            {
                                EmailItem e = m.Items[i];
                                if (!String.IsNullOrEmpty(e.DocID))
                                {
                                    // Valid or not, should be linked
                                    if (m_bMetadataLoaded)
                                    {
                                        try
                                        {
                                            string pathName = e.PathName;
                                            // Cuts the path at the first backslash at or after the
                                            // temp folder length. Example: temp folder
                                            // "C:\Temp\imp" (length 11) and
                                            // "C:\Temp\imp\msg1\a.txt" give "\msg1\a.txt".
                                            int pos = pathName.IndexOf('\\', nLen);
                                            if (-1 != pos)
                                            {
                                                pathName = pathName.Substring(pos);
                                            }
                                            docLink.OnUpdateReference(pathName, true, false);
                                        }
                                        catch (Exception)
                                        {
                                            // If the event call fails, continue skips
                                            // CreateDocRef, so that child gets no reference.
                                            continue;
                                        }
                                    }
                                    try
                                    {
                                        CreateDocRef(doc, e.DocID, attachmentDocRefName);
                                    }
                                    catch (Exception e2)
                                    {
                                        // A failed reference is logged with the child's path and
                                        // the remaining children are still processed.
                                        log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_CreateRefsError, e.PathName), e2);
                                    }
                                }
                            }
                        }
                        catch (Exception)
                        {
                        }
                        // The closing events and the context reset run after both success and
                        // failure for this message.
                        if (m_bMetadataLoaded)
                        {
                            try
                            {
                                docLink.AfterUpdateReferences(false);
                                docLink.TerminateUpdateReferences(false);
                            }
                            catch (Exception)
                            {
                            }
                            m_MDS.SetContext(null, 0, null);
                        }
                        SafelyReleaseObject(refs);
                        refs = null;
                        SafelyReleaseObject(dref);
                        dref = null;
                        SafelyReleaseObject(doc);
                        doc = null;
                    }
                }
            }
            // The reference type is released once, after all messages.
            SafelyReleaseObject(reft);
            reft = null;
        }

        /// <summary>
        /// Set State To Release
        /// </summary>
        /// <param name="emailList"></param>
        public void Batch_Release(List<EmailMessage> emailList)
        {
            // For each valid item with a DocID, acts on the workflow status: a new document has
            // its working copy submitted through a version extender, and a document in work is
            // moved to the released state with an empty comment and the current user. Other
            // statuses are left unchanged.
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            if (emailList == null || emailList.Count == 0)
            {
                return;
            }
            foreach (EmailMessage m in emailList)
            {
                for (int i = m.Items.Count, pos = 0; pos < i; pos++)
                {
                    EmailItem e = m.Items[pos];
                    if (e.IsValid && !String.IsNullOrEmpty(e.DocID))
                    {
                        AMDocument doc = null;
                        IAMDocumentWorkFlow workflow = null;
                        IAMVersionExtender ext = null;
                        IAMSDWFExtender sdwf = null;
                        try
                        {
                            doc = m_rep.GetFSObject(e.DocID) as AMDocument;
                            workflow = doc as IAMDocumentWorkFlow;
                            // The workflow interface comes from an as cast; a null result throws
                            // here and is handled as a failed item.
                            switch (workflow.Status)
                            {
                                case DWF_STATES.DWF_STATE_ATTRIBUTE_NEW:
                                    {
                                        #region Version est-able...

                                        // The extender is bound to the document with parent window
                                        // 0 and m_Svc.
                                        ext = new AMVersionExtenderClass();
                                        ext.Init(doc, GetDesktopWindow().ToInt32(), m_Svc);

                                        // Release the Document used for the initialisation of the Extender Version
                                        // Otherwise Exception in the SubmitWorkingCopy()
                                        SafelyReleaseObject(workflow);
                                        workflow = null;

                                        ext.SubmitWorkingCopy(false);

                                        #endregion
                                        break;
                                    }
                                case DWF_STATES.DWF_STATE_ATTRIBUTE_INWORK:
                                    {
                                        #region SDWF...

                                        // In this branch the extender is initialised from the
                                        // workflow interface, with the doc variable released
                                        // first.
                                        sdwf = new AMSDWFExtenderClass();

                                        SafelyReleaseObject(doc);
                                        doc = null;

                                        sdwf.Init(workflow, GetDesktopWindow().ToInt32(), m_Svc);

                                        // Not 'checked out', conserve the same version in the author work area
                                        sdwf.ChangeState(DWF_STATES.DWF_STATE_ATTRIBUTE_RELEASED, "", m_rep.User);

                                        #endregion
                                        break;
                                    }
                            }
                        }
                        catch (Exception e2)
                        {
                            // Logs a warning and moves to the next item; the finally block still
                            // detaches and releases everything for this one.
                            log.Warn("SetStateToReleased failed.", e2);
                            continue;
                        }
                        finally
                        {
                            // Each extender is detached with Init(null, 0, null) before its
                            // wrapper is released.
                            if (ext != null)
                            {
                                ext.Init(null, 0, null);
                                SafelyReleaseObject(ext);
                                ext = null;
                            }
                            if (sdwf != null)
                            {
                                sdwf.Init(null, 0, null);
                                SafelyReleaseObject(sdwf);
                                sdwf = null;
                            }
                            SafelyReleaseObject(workflow);
                            workflow = null;
                            SafelyReleaseObject(doc);
                            doc = null;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Asks the repository for its info flags masked with WIM_READ_CONSOLIDATED and returns
        /// true for any nonzero answer. Any failure, including a null m_rep or a repository without
        /// IAMDocumentRepository11, is logged and gives false.
        /// </summary>
        public bool IsWimOff()
        {
            uint ret = 0;
            try
            {
                ret = (m_rep as IAMDocumentRepository11).GetInfoFlags((uint)WorkIsolationMode.WIM_READ_CONSOLIDATED);
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_GetInfoFlagsError, e);
            }
            return (0 == ret) ? false : true;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="FullFolderPath">MUST start with \</param>
        /// <returns></returns>
        public bool FolderExists(string FullFolderPath)
        {
            // Returns true only when the path resolves to a folder; any failure gives false.
            bool RESULT = false;
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            IAMFSObject fs = null;
            try
            {
                string ID = m_rep.PathToID(FullFolderPath);
                fs = m_rep.GetFSObject(ID);
                RESULT = fs.IsFolder;
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(fs);
                fs = null;
            }
            return (RESULT);
        }

        /// <summary>
        /// Creates a folder.
        /// </summary>
        /// <param name="FullFolderPath">MUST start with \</param>
        public void CreateFolder(string FullFolderPath)
        {
            // The exception names "AMMProxy" rather than THIS_CLASS_NAME.
            if (disposed)
            {
                throw new ObjectDisposedException("AMMProxy");
            }

            IAMFSObject fs = null;
            IAMFolder folder = null;
            IAMFolder child = null;

            // "\" is the root and needs nothing. A leading backslash is stripped and the rest
            // split on backslashes, so "\A\B" becomes "A" then "B".
            if (FullFolderPath == @"\")
            {
                return;
            }
            if (FullFolderPath.StartsWith(@"\"))
            {
                FullFolderPath = FullFolderPath.Substring(1);
            }
            string[] folderElements = FullFolderPath.Split(new char[] { '\\' });

            string iname = "(not assigned)";
            try
            {
                folder = m_rep.Root;
                // Walks down from the root one element at a time and creates a folder wherever no
                // child with that display name exists. An empty element, as from "A\\B" or a
                // trailing backslash, is looked up and created like any other name.
                foreach (string element in folderElements)
                {
                    if (folder.HasChildWithDisplayName(element))
                    {
                        child = (IAMFolder)folder.get_FSObjectWithDisplayName(ENUMFOLDERFLAGS.EFF_DONT_SEARCH_SUBFOLDERS, element);
                        // The parent wrapper is released as the walk moves down, so only the
                        // current level is held.
                        Marshal.ReleaseComObject(folder);
                        folder = child;
                    }
                    else
                    {
                        child = folder.NewFolder();
                        // iname records the last element being created, which the error log
                        // reports.
                        iname = element;
                        child.DisplayName = element;
                        Marshal.ReleaseComObject(folder);
                        folder = child;
                    }
                }
            }
            catch (Exception e)
            {
                // Failures are logged, not thrown; folders created before the failure stay in the
                // vault.
                log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_CreateFolderError, FullFolderPath, iname), e);
            }
            finally
            {
                SafelyReleaseObject(fs);
                fs = null;
                SafelyReleaseObject(folder);
                folder = null;
                SafelyReleaseObject(child);
                child = null;
            }
        }

        /// <summary>
        /// Resolves the vault path, opens a draft version, loads the new content from the temporary
        /// file through the document UI storage, applies properties, replaces the references, sets
        /// the version number and ends the draft with the comment. Returns the document ID on
        /// success; any failure is logged and rethrown.
        /// </summary>
        public string CreateNewVersion(string FullPath, string TmpFileName, string comment, string versionName,
            IDictionary<string, object> names_and_values, IList<string> references)
        {
            string RESULT = null;
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

#pragma warning disable IDE0059 // Unnecessary assignment of a value
            IAMFSObject fs = null;
#pragma warning restore IDE0059 // Unnecessary assignment of a value
            AMDocument doc = null;
            AMDocumentUI dui = null;
            IAMUIStorage amStorage = null;
            IAMVersionable5 vers = null;
            try
            {
                RESULT = m_rep.PathToID(FullPath);
                doc = (AMDocument)m_rep.GetFSObject(RESULT);
                vers = (IAMVersionable5)doc;
                // RESULT held the path's ID only to fetch the document; clearing it means the
                // method has no ID to return until the draft is finished.
                RESULT = null;
                // The output of BeginDraftVersion is discarded.
                vers.BeginDraftVersion(out _);

                dui = new AMDocumentUIClass();
                ((IAMEdmUIPersist)dui).Init(doc, null);
                amStorage = (IAMUIStorage)dui;
                amStorage.LoadFromFile(TmpFileName, null);

                SetProperties2(doc, names_and_values);

                try
                {
                    // A reference failure is reported through Util.ReportError, rethrown, and then
                    // also logged by the outer catch.
                    CreateReferences(doc, references);
                }
                catch (Exception e)
                {
                    Util.ReportError(String.Format(LotusManagerUI.Properties.Resources.Facade_CreateRefsError, FullPath), e);
                    throw;
                }

                vers.VersionNr = versionName;
                // bSilent (in FALSE implies comment being ignored!!!)
                vers.EndDocumentDraftVersion(0, comment);

                // retrieve ID
                RESULT = doc.ID;
            }
            catch (Exception e)
            {
                log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_CreateDocumentError1, FullPath), e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(vers);
                vers = null;
                SafelyReleaseObject(amStorage);
                amStorage = null;
                SafelyReleaseObject(dui);
                dui = null;
                SafelyReleaseObject(doc);
                doc = null;
                SafelyReleaseObject(fs);
                fs = null;
            }
            return RESULT;
        }
        #endregion

        #region Support methods (move 'em where necessary)...

        #region Properties...

        /// <summary>
        /// Retrieve a 'stringified version' of a value of a general property
        /// </summary>
        /// <param name="props"></param>
        /// <param name="name"></param>
        /// <returns></returns>
        private object GetProperty(AMPropertyCollection props, string name)
        {
            // Returns prop.Value as COM gives it, or null after logging a warning when the
            // property cannot be read.
            AMProperty prop = null;
            try
            {
                prop = props.Get(name);
                return prop.Value;
            }
            catch (Exception e)
            {
                log.Warn(String.Format(LotusManagerUI.Properties.Resources.Facade_AmmPropertyNotAvailableError, name), e);
            }
            finally
            {
                SafelyReleaseObject(prop);
                prop = null;
            }
            return null;
        }

        /// <summary>
        /// Assign document properties. Only custom properties.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="TheBag"></param>
		private void SetProperties(AMDocument doc, IDictionary<string, object> TheBag)
		{
            // Writes only to the "Custom" set. Keys starting with "_" set document fields instead,
            // and every other key goes to SetProperty; the collection is saved once at the end. A
            // null or empty bag does nothing.
            AMPropertyCollection propsColl = null;
			try
			{
				if (TheBag != null && TheBag.Count > 0)
                {
                    propsColl = doc.LoadProperties("Custom");

                    foreach (string key in TheBag.Keys)
                    {
                        // The reserved keys are matched after ToLower: "_modifiedtime" is applied
                        // only when the value is a DateTime, "_modifiedby" and "_importedfrom" are
                        // cast to string, and any other underscore key is ignored.
                        if (key.StartsWith("_"))
                        {
                            switch (key.ToLower())
                            {
                                case "_modifiedtime":
                                    if (TheBag[key] is System.DateTime)
                                    {
                                        doc.Modified = (DateTime)TheBag[key];
                                    }
                                    break;

                                case "_modifiedby":
                                    doc.ModifiedBy = (string)TheBag[key];
                                    break;

                                case "_importedfrom":
                                    doc.ImportedFrom = (string)TheBag[key];
                                    break;
                            }
                        }
                        else
                        {
                            // Metadata (Custom Props)
                            SetProperty(propsColl, key, TheBag[key]);
                        }
                    }

                    doc.SaveProperties(propsColl);
                }
            }
            finally
            {
                SafelyReleaseObject(propsColl);
            }
        }

        private AMPropertySet GetPropertySet(string strPropSetName)
        {
            // Looks a property set up by name in the environment. A missing set makes Item throw,
            // which propagates; the caller owns and releases the returned set.
            AMPropertySet RESULT = null;
            AMEDMEnvironment env = null;
            AMTableViewCollection propsets = null;
            try
            {
                env = m_rep.Environment;
                propsets = env.PropertySets;

                object key = strPropSetName;
                RESULT = (AMPropertySet)propsets.Item(ref key);
            }
            finally
            {
                SafelyReleaseObject(propsets);
                propsets = null;
                SafelyReleaseObject(env);
                env = null;
            }
            return RESULT;
        }

        /// <summary>
        /// Collects the distinct set prefixes used in the bag's keys; a key without a dot, or with
        /// a dot at position 0, counts as "Custom". StringDictionary stores its keys in lower case,
        /// so {"Title", "Doc.Rev", "Doc.Author"} gives "custom" and "doc", in no guaranteed order.
        /// </summary>
        private static string[] PropertySetNames(IDictionary<string, object> TheBag)
        {
            #region Create list of proper items

            StringDictionary setsofbag = new StringDictionary();
            foreach (string name in TheBag.Keys)
            {
                string setName;
                int i = name.IndexOf(".");
                if (i > 0)
                {
                    setName = name.Substring(0, i);
                }
                else
                {
                    setName = "Custom";
                }

                if (!setsofbag.ContainsKey(setName))
                {
                    setsofbag.Add(setName, "");
                }
            }

            string[] PropNames = new string[setsofbag.Keys.Count];
            setsofbag.Keys.CopyTo(PropNames, 0);

            #endregion
            return PropNames;
        }
        #endregion

        #region Properties 2 (post 1.5) ...

        /// <summary>
        /// Assign document properties
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="TheBag"></param>
        private void SetProperties2(AMDocument doc, IDictionary<string, object> TheBag)
        {
            // Binds a data source to the document and writes every bag entry through it, then
            // applies them all at once. With metadata loaded, the update events bracket the write
            // and may change each value first. A null or empty bag returns at once.
            if (TheBag == null || TheBag.Count == 0)
            {
                return;
            }

            AMDataSourceClass ods = null;
            IAMDocCADLinkEvents docLink = m_MDS as IAMDocCADLinkEvents;
            try
            {
                ods = new AMDataSourceClass();
                ods.Object = doc;

                if (m_bMetadataLoaded)
                {
                    // MetaData services
                    try
                    {
                        m_MDS.SetContext(doc, GetDesktopWindow().ToInt32(), m_Svc);
                        docLink.InitializeUpdateProperties(false);
                        docLink.BeforeUpdateProperties(false);
                    }
                    catch (Exception)
                    {
                    }
                }

                foreach (string key in TheBag.Keys)
                {
                    object val = TheBag[key];
                    if (key.StartsWith("_"))
                    {
                        switch (key.ToLower())
                        {
                            case "_modifiedtime":
                                // A non-DateTime value for "_modifiedtime" skips the key.
                                if (!(val is DateTime))
                                {
                                    continue;
                                }
                                doc.Modified = (DateTime)val;
                                break;

                            case "_modifiedby":
                                doc.ModifiedBy = (String)val;
                                break;

                            case "_importedfrom":
                                doc.ImportedFrom = (String)val;
                                break;
                        }
                    }
                    else
                    {
                        string propName;
                        // A bare key goes to the Custom set: "Title" becomes "Custom.Title", while
                        // "Doc.Rev" is used as is.
                        if (!key.Contains("."))
                        {
                            propName = "Custom." + key;
                        }
                        else
                        {
                            propName = key;
                        }
                        if (m_bMetadataLoaded)
                        {
                            try
                            {
                                // The value is passed by ref so the event handler can replace it
                                // before it is written; a failure skips the key.
                                docLink.AfterReadProperty(propName, ref val);
                            }
                            catch (Exception)
                            {
                                continue;
                            }
                        }
                        try
                        {
                            // A value that cannot be set is skipped and the other keys still go
                            // through.
                            ods.set_PropertyValue(propName, ref val);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                // One apply for all collected values, so only a failure here, or in the calls
                // before the loop, reaches the catch below.
                ods.ApplyPropertyValues();
            }
            catch (Exception)
            {
                // On failure the data source is refreshed, detached and released before the
                // exception is rethrown; setting ods to null makes the finally block skip that
                // step.
                try
                {
                    if (ods != null)
                    {
                        ods.RefreshPropertyValues();
                        ods.Object = null; // Mandatory!!
                    }
                    SafelyReleaseObject(ods);
                    ods = null;
                }
                catch (Exception)
                {
                }
                throw;
            }
            finally
            {
                // The closing events and the context reset run on success and failure alike; the
                // data source clean-up after them runs only when the catch has not already done
                // it.
                if (m_bMetadataLoaded)
                {
                    try
                    {
                        docLink.AfterUpdateProperties(false);
                        docLink.TerminateUpdateProperties(false);
                    }
                    catch (Exception)
                    {
                    }
                    m_MDS.SetContext(null, 0, null);
                }
                try
                {
                    if (ods != null)
                    {
                        ods.RefreshPropertyValues();
                        ods.Object = null; // Mandatory!!
                    }
                    SafelyReleaseObject(ods);
                    ods = null;
                }
                catch (Exception)
                {
                }
            }
        }
        #endregion

        #region Properties 3 (fake bulk import v2 e v3) ...

        private static void GetProperties(AMDocument doc, out Dictionary<string, object> TheBag)
		{
			// TheBag stays null when the document has no Custom properties and is created on the
			// first one. A repeated property name makes Add throw ArgumentException.
			TheBag = null;
			AMPropertyCollection props = null;
			AMProperty prop = null;
			try
			{
				props = doc.LoadProperties("Custom");
				for (int i = 0; i < props.Count; i++)
				{
					prop = props.Item(i);
					if (TheBag == null)
					{
						TheBag = new Dictionary<string, object>();
					}
					TheBag.Add(prop.Name, prop.Value);
				}
			}
			finally
			{
				SafelyReleaseObject(props);
				SafelyReleaseObject(prop);
			}
		}

        /// <summary>
        /// Returns "" when the document type exists, or a formatted message naming it when the
        /// lookup throws.
        /// </summary>
        private string CheckDocType(AMTableViewCollection doctypes, string DocTypeName)
        {
            AMDocumentType doctype = null;
            object key = DocTypeName;
            try
            {
                doctype = (AMDocumentType)doctypes.Item(ref key);
            }
            catch (Exception)
            {
                return String.Format(LotusManagerUI.Properties.Resources.Facade_DocTypeNotDefinedMsg, DocTypeName);
            }
            finally
            {
                SafelyReleaseObject(doctype);
            }
            return "";
        }

        /// <summary>
        /// Same check as CheckDocType, for a reference type.
        /// </summary>
        private string CheckRefType(AMTableViewCollection reftypes, string DocRefTypeName)
        {
            AMDocRefType reftype = null;
            object key = DocRefTypeName;
            try
            {
                reftype = (AMDocRefType)reftypes.Item(ref key);
            }
            catch (Exception)
            {
                return String.Format(LotusManagerUI.Properties.Resources.Facade_RefTypeNotDefinedMsg, DocRefTypeName);
            }
            finally
            {
                SafelyReleaseObject(reftype);
            }
            return "";
        }

        private void AppendError(StringBuilder sb, string msg)
        {
            // Empty messages are skipped, so the builder collects only real errors, one per line.
            if (msg.Length > 0)
            {
                sb.Append(msg + Environment.NewLine);
            }
        }

        /// <summary>
        /// Checks every reference type name first, then every document type name, collecting one
        /// line per missing name. CR and LF are trimmed from both ends, so the result is "" when
        /// everything is defined, and two missing names give two lines without a trailing newline.
        /// Null arrays or environment failures are logged and rethrown.
        /// </summary>
        public string CheckDocTypesAndRefTypes(string[] DocTypeNames, string[] DocRefTypeNames)
        {
            AMEDMEnvironment env = null;
            AMTableViewCollection refs = null;
            AMTableViewCollection doctypes = null;
            StringBuilder sb = new StringBuilder();
            try
            {
                env = m_rep.Environment;
                refs = env.DocRefTypes;
                foreach (string RefType in DocRefTypeNames)
                {
                    AppendError(sb, CheckRefType(refs, RefType));
                }

                doctypes = env.DocumentTypes;
                foreach (string DocType in DocTypeNames)
                {
                    AppendError(sb, CheckDocType(doctypes, DocType));
                }
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_CheckTypesError, e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(doctypes);
                SafelyReleaseObject(refs);
                SafelyReleaseObject(env);
            }
            return (sb.ToString().Trim('\r', '\n'));
        }

        /// <summary>
        /// Create dependencies among documents.
        /// </summary>
        /// <param name="doc">live object to which a reference will be assigned</param>
        /// <param name="AMM_ID">AMM ID (Target of the reference)</param>
        /// <param name="DocRefTypeName">reference type selected in setup time (custom)</param>
        private void CreateDocRef(AMDocument doc, string AMM_ID, string DocRefTypeName)
        {
            IAMFSObject fsTarget = null;
            AMDocRefType reftype = null;
            AMEDMEnvironment env = null;
            AMTableViewCollection reftypes = null;
            AMDocRef docref = null;
            try
            {
                // If no name provided, no reference will be created
                if (DocRefTypeName.Length > 0)
                {
                    fsTarget = m_rep.GetFSObject(AMM_ID);
                    env = m_rep.Environment;
                    reftypes = env.DocRefTypes;
                    object key = DocRefTypeName;
                    try
                    {
                        reftype = (AMDocRefType)reftypes.Item(ref key);
                    }
                    catch (Exception)
                    {
                        throw new ImimpMissingRefTypeException(String.Format(LotusManagerUI.Properties.Resources.Facade_RefTypeNotDefinedMsg, DocRefTypeName));
                    }

                    IAMDocRefType2 reftype2 = reftype as IAMDocRefType2;
                    // IsPart is set on the reference type object from the environment, not on this
                    // reference alone, and only when IAMDocRefType2 is available and the flag is
                    // still false.
                    if (null != reftype2 && !reftype2.IsPart)
                    {
                        reftype2.IsPart = true;
                    }
                    object o = fsTarget;
                    docref = doc.NewDocRef(ref o, reftype);
                    docref.DisplayName = fsTarget.DisplayName;
                }
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_CreateDocRefError, e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(docref);
                SafelyReleaseObject(reftypes);
                SafelyReleaseObject(env);
                SafelyReleaseObject(reftype);
                SafelyReleaseObject(fsTarget);
            }
        }

        /// <summary>
        /// An empty name does nothing, and a name already present in AllDocumentProperties is left
        /// as it is. Otherwise "Set.Name" is split at the first dot, so "Doc.Rev" gives set "Doc"
        /// and property "Rev" and a bare name uses "Custom". The set and the definition are each
        /// found or created, and the definition's type is then set to propType.
        /// </summary>
        public void CreateProperty(string propertyName, AMPROPERTYTYPES propType)
        {
            AMEDMEnvironment env = null;
            AMTableViewROCollection amprops = null;
            AMPropertyDef prop = null;
            try
            {
                if (propertyName.Length > 0)
                {
                    env = m_rep.Environment;
                    amprops = env.AllDocumentProperties;

                    // check if the property exists already
                    object key = propertyName;
                    try
                    {
                        prop = (AMPropertyDef)amprops.Item(ref key);
                    }
                    catch (Exception)
                    {
                    }
                    if (prop == null)
                    {
                        string setName;
                        string propName;
                        int i = propertyName.IndexOf(".");
                        if (i > 0)
                        {
                            setName = propertyName.Substring(0, i);
                            propName = propertyName.Substring(i + 1);
                        }
                        else
                        {
                            setName = "Custom";
                            propName = propertyName;
                        }

                        AMTableViewCollection propsets = env.PropertySets;
                        AMPropertySet checkPropSet = null;
                        AMPropertyDef checkPropPropDef = null;

                        key = setName;
                        try
                        {
                            checkPropSet = env.PropertySets.Item(ref key) as AMPropertySet;
                        }
                        catch (Exception)
                        {
                        }

                        if (checkPropSet == null)
                        {
                            // A missing set is created on the fly.
                            checkPropSet = env.NewPropertySet(setName);
                        }

                        try
                        {
                            checkPropPropDef = checkPropSet.GetPropertyDefWithName(propName);
                        }
                        catch (Exception)
                        {
                        }

                        if (checkPropPropDef == null)
                        {
                            // A missing definition is created with user effectivity.
                            checkPropPropDef = checkPropSet.NewPropertyDef(propName, AMPROPERTYEFFECTIVITYTYPES.AMPROPEFFECTIVITY_USER);
                        }

                        if (checkPropPropDef != null)
                        {
                            // Also runs for a definition that already existed in the set, whose
                            // type is then overwritten.
                            checkPropPropDef.Type = propType;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_CreatePropertyError, e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(amprops);
                SafelyReleaseObject(prop);
                SafelyReleaseObject(env);
            }
        }

        /// <summary>
        /// Deletes all outgoing references of any type, then adds one per entry. Each entry is
        /// split after its first '}': "{A1}MyRef" gives target "{A1}" and type "MyRef". Entries
        /// without '}', or with it at position 0, are skipped, and an empty type part only removes,
        /// since CreateDocRef does nothing for an empty type.
        /// </summary>
        private void CreateReferences(AMDocument doc, IList<string> TheRefs)
        {
            AMTableViewCollection refs = null;
            AMDocRef dr = null;
            ArrayList ar = new ArrayList();
            try
            {
                // Load Existing Refs...
                refs = doc.OutgoingDocRefs(null, false);
                int i2 = Convert.ToInt32(refs.Count());
                for (int i = 0; i < i2; i++)
                {
                    object key = i;
                    dr = (AMDocRef)refs.Item(ref key);

                    ar.Add(dr.ID);
                    if (dr != null)
                    {
                        Marshal.ReleaseComObject(dr);
                        dr = null;
                    }
                }
                SafelyReleaseObject(refs);
                refs = null;

                // Deletion happens after the indexed walk, so the collection is not changed while
                // it is being read by index.
                foreach (string s in ar)
                {
                    doc.DeleteOutGoingDocRefWithID(s);
                }

                // Add the list of new references
                if (TheRefs != null && TheRefs.Count > 0)
                {
                    foreach (string s in TheRefs)
                    {
                        int pos = s.IndexOf("}");
                        if (pos > 0)
                        {
                            string target = s.Substring(0, pos + 1);
                            string reftype = s.Substring(pos + 1);
                            CreateDocRef(doc, target, reftype);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_CreateRefError, e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(refs);
                refs = null;
                SafelyReleaseObject(dr);
                dr = null;
            }
        }

        /// <summary>
        /// Lists the direct document children of a folder and returns column 3 of each row. Folders
        /// and deeper levels are not included.
        /// </summary>
        private string[] GetFolderElements(string FullFolderPath)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            string[] RESULT;

            IAMFolder parentFolder = null;
            IAMTableView tabView = null;
            try
            {
                string ID = m_rep.PathToID(FullFolderPath);
                parentFolder = (IAMFolder)m_rep.GetFSObject(ID);
                tabView = (IAMTableView)parentFolder.get_Elements((ENUMFOLDERFLAGS.EFF_DONT_SEARCH_SUBFOLDERS | ENUMFOLDERFLAGS.EFF_RETURN_DOCUMENTS), null, -3);
                object[] vals = (object[])tabView.GetMultipleRowColumns(0, -1);
                RESULT = new string[tabView.RowCount];
                for (int i = 0; i < tabView.RowCount; i++)
                {
                    RESULT[i] = (string)((object[])(vals[i]))[3]; // name
                }
            }
            finally
            {
                SafelyReleaseObject(tabView);
                tabView = null;
                SafelyReleaseObject(parentFolder);
                parentFolder = null;
            }
            return RESULT;
        }

        private string StripNumericSuffix(string intendedName)
        {
            // Removes the last "(n)" when n parses as an int and '(' is not the first character,
            // trimming both sides. Example: "Report (3).pdf" gives "Report.pdf", while "(3)x" and
            // "a (x)" come back unchanged.
            int iL = intendedName.LastIndexOf("(");
            int iR = intendedName.LastIndexOf(")");
            int k;
            if (iL > 0 && iR > iL && int.TryParse(intendedName.Substring(iL + 1, iR - iL - 1), out k))
            {
                return intendedName.Substring(0, iL).Trim() + intendedName.Substring(iR + 1).Trim();
            }
            return intendedName;
        }

        /// <summary>
        /// Returns intendedName unchanged when the folder has no document with that name, compared
        /// ignoring case since StringDictionary keys are case-insensitive. Otherwise it tries stem
        /// " (k)" ext for k from 1 upward, and after 64999 taken names falls back to a new GUID
        /// plus the extension.
        /// </summary>
        private string InventNewName(string path, string intendedName)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            string[] names = GetFolderElements(path);

            string result;

            StringDictionary dic = new StringDictionary();

            foreach (string folderElement in names)
            {
                dic.Add(folderElement, null);
            }

            if (dic.ContainsKey(intendedName))
            {
                // Strip out an existing numerical suffix
                string stem = Path.GetFileNameWithoutExtension(StripNumericSuffix(intendedName)).Trim();
                // The extension comes from the original name. Example: the folder holds "a.txt"
                // and "a (1).txt" and the intended name is "a.txt", so "a (1).txt" is taken and "a
                // (2).txt" is returned.
                string ext = Path.GetExtension(intendedName);

                for (int k = 1; k < 65000; k++)
                {
                    result = stem + " (" + k.ToString() + ")" + ext;
                    if (!dic.ContainsKey(result))
                    {
                        return result;
                    }
                }
                result = Guid.NewGuid().ToString() + ext;
            }
            else
            {
                result = intendedName;
            }
            return result;
        }

        /// <summary>
        /// Returns the full path unchanged when no document exists there. Otherwise it returns only
        /// the new file name from InventNewName, without the directory part.
        /// </summary>
        public string GenerateUniqueName(string strDocFullPathName)
        {
            if (DocumentExists(strDocFullPathName))
            {
                return InventNewName(Path.GetDirectoryName(strDocFullPathName), Path.GetFileName(strDocFullPathName));
            }
            return strDocFullPathName;
        }

        /// <summary>
        /// Folder IDs are ignored. A document is deleted through its parent folder, and the
        /// document's own wrapper is released before the delete call.
        /// </summary>
        public void DeleteDocumentWithID(string docIDtoDelete)
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }

            IAMFSObject amObject = null;
            IAMFolder parentAMFolder = null;
            try
            {
                amObject = m_rep.GetFSObject(docIDtoDelete);
                if (!amObject.IsFolder)
                {
                    parentAMFolder = amObject.ParentFolder;
                    SafelyReleaseObject(amObject);
                    amObject = null;
                    parentAMFolder.DeleteFSObjectWithID(docIDtoDelete);
                }
            }
            finally
            {
                SafelyReleaseObject(amObject);
                amObject = null;
                SafelyReleaseObject(parentAMFolder);
                parentAMFolder = null;
            }
        }

        public string CreateDocument(string FullPath, string TmpFileName, string DocTypeName, string comment, string versionName,
            IDictionary<string, object> names_and_values, IList<string> references)
        {
            // Forwards to the eight-argument overload with "" as the last argument.
            return CreateDocument(FullPath, TmpFileName, DocTypeName, comment, versionName, names_and_values, references, "");
        }
        #endregion
        #endregion

        #region IIM compatible extensions...

		/// <summary>
		/// Copies the lookup list's values into a zero-based string array sized from the array's
		/// bounds, so values with bounds 1 to 3 give three strings. Failures propagate to the
		/// caller.
		/// </summary>
		public string[] GetLookupListValues(string lookupListName)
		{
			IAMLookupList lst = null;
			IAMEDMEnvironment2 env = null;
			try
			{
				env = (IAMEDMEnvironment2)m_rep.Environment;
				lst = env.GetLookupListWithName(lookupListName);
				Array vals = (Array)lst.Values;
				string[] RESULT = new string[vals.GetUpperBound(0) - vals.GetLowerBound(0) + 1];
				vals.CopyTo(RESULT, 0);
				return (RESULT);
			}
			catch (Exception)
			{
				throw;
			}
			finally
			{
				SafelyReleaseObject(lst);
				lst = null;
				SafelyReleaseObject(env);
				env = null;
			}
		}

        /// <summary>
        /// Creates a reference type with the given display name, copy-with-parent and is-part
        /// flags, and with SetByHand turned off.
        /// </summary>
        private void CreateReferenceType(AMEDMEnvironment env, string DocRefTypeName,
                                         string DocRefTypeDisplayName, bool fCopyWithParent,
                                         bool fIsPart)
        {
            AMDocRefType rt = null;
            try
            {
                rt = env.NewDocRefType(DocRefTypeName);
                rt.DisplayName = DocRefTypeDisplayName;
                rt.CopyWithParent = fCopyWithParent;
                rt.SetByHand = false;
                ((IAMDocRefType4)rt).IsPart = fIsPart;
            }
            finally
            {
                SafelyReleaseObject(rt);
                rt = null;
            }
        }

        /// <summary>
        /// Creates seven fixed reference types and then reopens with true. The first failure is
        /// only logged as a warning, and it skips both the remaining types and the reopen.
        /// </summary>
        public void CreateRefTypes()
        {
            if (disposed)
            {
                throw new ObjectDisposedException(THIS_CLASS_NAME);
            }
            try
            {
                AMEDMEnvironment env = null;
                try
                {
                    env = m_rep.Environment;
                    CreateReferenceType(env, "InvGenRef", "Inventor Generic Reference", true, true);
                    CreateReferenceType(env, "InvIPTRef", "Inventor Part Reference", true, true);
                    CreateReferenceType(env, "InvIAMRef", "Inventor Assembly Reference", true, true);
                    CreateReferenceType(env, "InvIPNRef", "Inventor Presentation Reference", true, true);
                    CreateReferenceType(env, "InvPTBRef", "Inventor Parameter Table Reference", true, true);
                    CreateReferenceType(env, "AutoCAD External Reference", "AutoCAD External Reference", true, true);
                    CreateReferenceType(env, "AutoCAD Raster Image Reference", "AutoCAD Raster Image Reference", true, true);
                }
                finally
                {
                    SafelyReleaseObject(env);
                    env = null;
                }
                m_rep.ReOpen(true);
            }
            catch (Exception e)
            {
                log.Warn(e); // trace issues
            }
        }

        /// <summary>
        /// Returns silently when the vault cannot be opened. Otherwise it removes the whole
        /// datastore by name, not just the vault. Errors are logged and rethrown, and VaultExists
        /// can itself throw server-not-available first.
        /// </summary>
        public static void DeleteVault(string serverName, string datastoreName, string vaultName)
        {
            if (!VaultExists(serverName, datastoreName, vaultName))
            {
                return; // mais suave, sem erros...
            }
            AMDocumentRepository rep = null;
            DAMServer server = null;
            try
            {
                rep = HelperCreateInstance(serverName);
                server = rep.AMServer;
                server.RemoveDataStore(datastoreName);
            }
            catch (Exception e)
            {
                log.Error(String.Format(LotusManagerUI.Properties.Resources.Facade_DeleteVaultError, serverName, vaultName), e);
                throw;
            }
            finally
            {
                SafelyReleaseObject(server);
                server = null;
                SafelyReleaseObject(rep);
                rep = null;
            }
        }

        /// <summary>
        /// Splits "Set.Name" the same way as DocumentProperty, looks the definition up in that set
        /// and returns true only when its name matches ignoring case. Any failure, such as an
        /// unknown set or property, gives false.
        /// </summary>
        public bool IsPropertyDefined(string propertyName)
        {
            bool RESULT = false;
            object key = null;

			string category = "Custom";
			AMPropertySet propSet = null;
			AMPropertyDef prop = null;
			try
			{
				string[] propUpper = propertyName.Split('.');
				if (propUpper.Length > 1)
				{
					category = propUpper[0];
					propertyName = propUpper[1];
				}
				key = propertyName;
				propSet = GetPropertySet(category);
				prop = (AMPropertyDef)propSet.PropertyDefs.Item(ref key);
				if (String.Compare(prop.Name, propertyName, true) == 0)
				{
					RESULT = true;
				}
			}
			catch
			{
            }
			finally
			{
				SafelyReleaseObject(propSet);
				SafelyReleaseObject(prop);
            }
            return (RESULT);
        }

        /// <summary>
        /// Same lookup as IsPropertyDefined; returns the definition's Type boxed as an object, or
        /// null on any failure.
        /// </summary>
        public object GetPropertyType(string propertyName)
        {
            object RESULT = null;
            object key = null;

            string category = "Custom";
            AMPropertySet propSet = null;
            AMPropertyDef prop = null;
            AMTableViewCollection pdefs = null;
            try
            {
                string[] propUpper = propertyName.Split('.');
                if (propUpper.Length > 1)
                {
                    category = propUpper[0];
                    propertyName = propUpper[1];
                }
                key = propertyName;
                propSet = GetPropertySet(category);
                pdefs = propSet.PropertyDefs;
                prop = (AMPropertyDef)pdefs.Item(ref key);
                RESULT = prop.Type;
            }
            catch
            {
            }
            finally
            {
                SafelyReleaseObject(pdefs);
                SafelyReleaseObject(propSet);
                SafelyReleaseObject(prop);
            }
            return (RESULT);
        }

        /// <summary>
        /// Expects "Table(Column)": "Parts(Number)" gives table "Parts" and column "Number". Text
        /// without the parentheses leaves one element, the index throws, and the result is false.
        /// The column is matched against row 0 of ColumnsInfo with exact, case-sensitive equality.
        /// </summary>
        public bool IsTableDefined(string table)
        {
            string Name;
            string Column;
            bool RESULT = false;
            IAEMetaData md = null;
            IASVault vault = null;
            IASTable oTable = null;
            object[,] values;

            try
            {
                string[] elements = table.Split(new char[] { '(', ')' }, StringSplitOptions.RemoveEmptyEntries);
                Name = elements[0].Trim();
                Column = elements[1].Trim();

                // Same context bracket as GetTableValues; the finally block detaches m_MDS again.
                m_MDS.SetContext(m_rep, 0, m_Svc);
                md = (IAEMetaData)m_MDS.MetaData;
                vault = md.Vault;
                oTable = (IASTable)vault.get_Table(Name);
                values = (object[,])oTable.ColumnsInfo;

                for (int i = 0; i < values.GetLength(1); i++)
                {
                    if (values[0, i].ToString() == Column)
                    {
                        RESULT = true;
                        break;
                    }
                }
            }
            catch
            {
            }
            finally
            {
                m_MDS.SetContext(null, 0, null);
                SafelyReleaseObject(oTable);
                oTable = null;
                SafelyReleaseObject(vault);
                vault = null;
                SafelyReleaseObject(md);
                md = null;
            }
            return (RESULT);
        }

        /// <summary>
        /// True when the lookup call returns without throwing; any exception gives false.
        /// </summary>
        public bool IsLookupListDefined(string lookupListName)
        {
            bool RESULT = false;
            IAMLookupList lst = null;
            IAMEDMEnvironment2 env = null;
            try
            {
                env = (IAMEDMEnvironment2)m_rep.Environment;
                lst = env.GetLookupListWithName(lookupListName);
                RESULT = true;
            }
            catch
            {
            }
            finally
            {
                SafelyReleaseObject(lst);
                lst = null;
                SafelyReleaseObject(env);
                env = null;
            }
            return (RESULT);
        }

        /// <summary>
        /// Asks an object extender for the computed file name and only logs the old and new names;
        /// the document's DisplayName is not changed here. Folders are skipped, and any failure is
        /// logged.
        /// </summary>
        public void ReName(string docID)
        {
            string oldFilename;
            string newFilename;

            IAMDocument doc = null;
            IAMFSObject obj = null;
            AMObjectExtenderClass oe = null;
            try
            {
                obj = m_rep.GetFSObject(docID);
                if (!obj.IsFolder)
                {
                    doc = (IAMDocument)obj;
                    oldFilename = doc.DisplayName;
                    try
                    {
                        oe = new AMObjectExtenderClass();
                        oe.Init(doc, 0, m_Svc);
                        newFilename = oe.CalculateFileName();
                        if (!String.IsNullOrEmpty(newFilename))
                        {
                            // No renaming as EDM Standard extension has done the job... So just trace!!
                            log.InfoFormat("      {0} '{1}', '{2}'", LotusManagerUI.Properties.Resources.Facade_FileNameCalculation, oldFilename, newFilename);
                        }
                    }
                    catch
                    {
                    }
                    finally
                    {
                        // The extender is detached before it is released.
                        oe.Init(null, 0, null);
                        SafelyReleaseObject(oe);
                    }
                }
            }
            catch (Exception e)
            {
                log.Error(LotusManagerUI.Properties.Resources.Facade_FileNameCalculationError, e);
            }
            finally
            {
                SafelyReleaseObject(doc);
                doc = null;
                SafelyReleaseObject(obj);
                obj = null;
            }
        }

        /// <summary>
        /// Shows the EDM Explorer 'Properties' dialog.
        /// </summary>
        /// <param name="docPath">path of the file within the vault.</param>
        /// <param name="parentWindow">handle of the parent window.</param>
        public void ShowDocumentProperties(string docPath, int parentWindow)
        {
            string id;
            IAMDocument doc = null;
            IAMFSObject obj = null;
            AMEdmComDlgClass edm = null;
            try
            {
                // An unresolvable path gives "", so GetFSObject fails and the warning below is
                // logged instead of a dialog being shown.
                id = GetIDFromPath(docPath);
                obj = m_rep.GetFSObject(id);
                if (!obj.IsFolder)
                {
                    doc = (AMDocument)obj;
                    edm = new AMEdmComDlgClass();
                    edm.Properties(doc, parentWindow, m_Svc, 32);
                }
            }
            catch (Exception e)
            {
                log.Warn(String.Format("{0} '{1}'", LotusManagerUI.Properties.Resources.Facade_ShowDocPropertiesError, docPath), e);
            }
            finally
            {
                SafelyReleaseObject(doc);
                doc = null;
                SafelyReleaseObject(obj);
                obj = null;
                SafelyReleaseObject(edm);
                edm = null;
            }
        }

        /// <summary>
        /// Shows the EDM Explorer 'Compare' dialog.
        /// </summary>
        /// <param name="vaultDocPath">path of the file within the vault.</param>
        /// <param name="tmpDataFilePath">path of the file outside the vault.</param>
        /// <param name="parentHandle">handle of the parent window.</param>
        public void CompareDocs(string vaultDocPath, string tmpDataFilePath, int parentHandle)
        {
            string id;
            object obj;
            object fn;
            IAMDocument doc = null;
            IAMFSObject amfs = null;
            AMEdmComDlgClass edm = null;
            try
            {
                // Same path resolution as ShowDocumentProperties; the dialog gets the vault
                // document and the outside file path, both passed by ref as objects.
                id = GetIDFromPath(vaultDocPath);
                amfs = m_rep.GetFSObject(id);
                if (!amfs.IsFolder)
                {
                    doc = (AMDocument)amfs;
                    edm = new AMEdmComDlgClass();
                    obj = doc;
                    fn = tmpDataFilePath;
                    edm.Compare(parentHandle, ref obj, ref fn, m_Svc, 32);
                }
            }
            catch (Exception e)
            {
                log.Warn(String.Format("{0}, '{1}', '{2}' ", LotusManagerUI.Properties.Resources.Facade_CompareDocsPropertiesError, vaultDocPath, tmpDataFilePath), e);
            }
            finally
            {
                SafelyReleaseObject(doc);
                doc = null;
                SafelyReleaseObject(amfs);
                amfs = null;
                SafelyReleaseObject(edm);
                edm = null;
            }
        }

        /// <summary>
        /// Shows the vault picker with work packages shown and dates and datastores hidden. Every
        /// path through the while body ends in break, so the dialog is shown at most once. It
        /// returns "machine;datastore;vault;displayName;workPackage", or null on cancel or a failed
        /// native check.
        /// </summary>
        public static string SelectVault()
        {
            string RESULT = null;
            AMDocumentRepository rep = null;

            IAMOpenVaultDlg pickCtx = null;
            IAmContextDlg pickCtx2 = null;
            AmVaultLink context = null;
            try
            {
                pickCtx = new AMOpenVaultClass();
                pickCtx2 = new AmContextDlgClass();
                pickCtx.SelectedVault = context;
                pickCtx.ShowDateTime = false;
                pickCtx.ShowDatastores = false;
                pickCtx.ShowWorkPackages = true;
                while (pickCtx.Show((int)GetDesktopWindow()))
                {
                    context = (AmVaultLink)pickCtx.SelectedVault;

                    // A missing work package gives an empty last field, for example
                    // "SRV;DS;V1;Main;".
                    string wpDispName = String.IsNullOrEmpty(context.WorkPackageDisplayName) ? "" : context.WorkPackageDisplayName;
                    RESULT = context.MachineName + ";" + context.DataStoreName + ";" + context.VaultName
                           + ";" + context.VaultDisplayName + ";" + wpDispName;

                    bool bContextChecked = false;
                    foreach (CheckedContext ctx in checkedContexts)
                    {
                        if (String.Compare(ctx.machineName, context.MachineName, true) == 0 && String.Compare(ctx.datastoreName, context.DataStoreName, true) == 0
                            && String.Compare(ctx.vaultName, context.VaultName, true) == 0)
                        {
                            bContextChecked = true;
                            break;
                        }
                    }
                    // A context already checked returns its string without running the native
                    // check again.
                    if (bContextChecked)
                    {
                        break;
                    }

                    try
                    {
                        IntPtr h_V = IntPtr.Zero;
                        using (RegistryKey subKey = Registry.LocalMachine.OpenSubKey(reg_AmVault_AmVaultLink, false))
                        {
                            h_V = LoadLibrary(subKey.GetValue("").ToString());
                        }

                        if (IntPtr.Zero != h_V)
                        {
                            IntPtr h_p = GetProcAddress(h_V, "CheckVaultAuthentication");
                            if (IntPtr.Zero != h_p)
                            {
                                NativeInvoker pdd = Marshal.GetDelegateForFunctionPointer(h_p, typeof(NativeInvoker)) as NativeInvoker;

                                // The check runs against a repository created from the picked
                                // vault link; a failure clears RESULT and releases the repository.
                                rep = context.CreateVault(null) as AMDocumentRepository;
                                if (pdd.Invoke(rep, 0) != 0)
                                {
                                    RESULT = null;
                                    SafelyReleaseObject(rep);
                                    rep = null;
                                }

                                if (rep != null)
                                {
                                    // A vault that passed is closed at once and recorded so later
                                    // opens skip the check.
                                    rep.CloseRepository(false);
                                    checkedContexts.Add(new CheckedContext(context.MachineName, context.DataStoreName, context.VaultName));
                                }
                            }
                            FreeLibrary(h_V);
                        }
                    }
                    catch (Exception)
                    {
                    }

                    break;
                }
            }
            finally
            {
                SafelyReleaseObject(rep);
                rep = null;
                SafelyReleaseObject(pickCtx2);
                pickCtx2 = null;
                SafelyReleaseObject(pickCtx);
                pickCtx = null;
                SafelyReleaseObject(context);
                context = null;

                Application.VisualStyleState = System.Windows.Forms.VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled;
            }

            return RESULT;
        }

        /// <summary>
        /// Shows the picker preselected from profile. A checked vault opens through CreateVault,
        /// and any other through CreateVaultVsCheck, which records it on success. With a
        /// repository, the profile gets the vault identity, a folder picked in the browser, and is
        /// saved. Returns true only when a repository was obtained.
        /// </summary>
        public static bool BrowseContext(ref UserSettings profile, int handle)
        {
            bool RESULT = false;
            AmVaultLink link = null;
            IAmVaultLink2 vl2 = null;
            IAMObjectBrowser2 objBrowser2 = null;
            IAMOpenVaultDlg dlgSelect = null;
            try
            {
                dlgSelect = new AMOpenVaultClass();
                link = new AmVaultLinkClass();
                link.MachineName = profile.ServerName;
                link.DataStoreName = profile.DataStoreName;
                link.VaultName = profile.VaultName;
                dlgSelect.SelectedVault = link;
                dlgSelect.ShowDateTime = false;
                dlgSelect.ShowDatastores = false;
                dlgSelect.ShowWorkPackages = true;
                if (dlgSelect.Show(handle))
                {
                    vl2 = dlgSelect.SelectedVault as IAmVaultLink2;

                    bool bContextChecked = false;
                    foreach (CheckedContext ctx in checkedContexts)
                    {
                        if (String.Compare(ctx.machineName, vl2.MachineName, true) == 0 && String.Compare(ctx.datastoreName, vl2.DataStoreName, true) == 0
                            && String.Compare(ctx.vaultName, vl2.VaultName, true) == 0)
                        {
                            bContextChecked = true;
                            break;
                        }
                    }
                    // A throwaway facade supplies m_Svc for the dialogs and holds the repository;
                    // disposing it at the end stops its services and releases that repository.
                    using (AmmFacade doSelect = new AmmFacade())
                    {
                        if (bContextChecked)
                        {
                            doSelect.m_rep = vl2.CreateVault(null) as AMDocumentRepository;
                        }
                        else
                        {
                            object d2 = 0;
                            doSelect.m_rep = vl2.CreateVaultVsCheck(null, handle, ref d2) as AMDocumentRepository; // Check for CAD stuff
                            if (doSelect.m_rep != null)
                            {
                                checkedContexts.Add(new CheckedContext(vl2.MachineName, vl2.DataStoreName, vl2.VaultName));
                            }
                        }
                        if (doSelect.m_rep != null)
                        {
                            RESULT = true;

                            doSelect.Services_Start(doSelect.m_rep);
                            profile.ServerName = vl2.MachineName;
                            profile.DataStoreName = vl2.DataStoreName;
                            profile.VaultName = vl2.VaultName;
                            profile.VaultDisplayName = vl2.VaultDisplayName;
                            profile.WorkAreaName = String.IsNullOrEmpty(vl2.WorkPackageDisplayName) ? "" : vl2.WorkPackageDisplayName;

                            #region Optional behavior I tested. Allow for navigation.

                            string id1 = null;
                            string folder = profile.VaultFolder;
                            // VaultFolder stays "\" unless the browser yields an ID whose vault
                            // path resolves.
                            profile.VaultFolder = @"\"; // Makes me feel better! (Instead of optional navigation)

                            objBrowser2 = new AMObjectBrowserClass();
                            objBrowser2.SelectedVault = vl2;
                            try
                            {
                                // The previous folder is preselected when its path still resolves
                                // to an ID; any failure there is ignored.
                                if (!string.IsNullOrEmpty(folder))
                                {
                                    id1 = doSelect.m_rep.PathToID(folder);
                                }
                                if (!string.IsNullOrEmpty(id1))
                                {
                                    objBrowser2.SetSelectedItemID(id1);
                                }
                            }
                            catch (Exception)
                            {
                                // MANDATORY!!!
                            }
                            objBrowser2.SelectObjectDlgEx(AMOB_DLGTYPES.AMOB_FOLDERS, handle, doSelect.m_Svc);
                            id1 = objBrowser2.SelectedItemID;
                            if (!string.IsNullOrEmpty(id1))
                            {
                                folder = doSelect.GetPathFromID(objBrowser2.SelectedItemID);
                                if (!String.IsNullOrEmpty(folder))
                                {
                                    profile.VaultFolder = folder;
                                }
                            }

                            #endregion

                            profile.SaveUserSettings();
                        }
                    }
                }
            }
            finally
            {
                SafelyReleaseObject(objBrowser2);
                objBrowser2 = null;
                SafelyReleaseObject(dlgSelect);
                dlgSelect = null;
                SafelyReleaseObject(vl2);
                vl2 = null;
                SafelyReleaseObject(link);
                link = null;

                Application.VisualStyleState = System.Windows.Forms.VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled;
            }
            return RESULT;
        }

        /// <summary>
        /// Shows the work-area dialog for the given vault and returns the chosen work package's
        /// display name, or null on cancel or any failure.
        /// </summary>
        public static string SelectWorkArea(string serverName, string datastoreName, string vaultName)
        {
            string RESULT = null;

            IAmContextDlg objContext = null;
            AmVaultLink link = null;
            try
            {
                link = new AmVaultLinkClass();
                link.MachineName = serverName;
                link.DataStoreName = datastoreName;
                link.VaultName = vaultName;

                objContext = new AmContextDlgClass();
                objContext.SelectedVault = link;
                if (objContext.ShowWorkAreaDlg((int)GetDesktopWindow()))
                {
                    RESULT = (objContext.SelectedVault as IAmVaultLink).WorkPackageDisplayName;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(objContext);
                objContext = null;
                SafelyReleaseObject(link);
                link = null;

                Application.VisualStyleState = System.Windows.Forms.VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled;
            }
            return RESULT;
        }

        public static string SelectFolder(string serverName, string datastoreName, string vaultName, string workAreaName, int handle)
        {
            // Due to COM dependencies, i suggest to cast a new browse form each time
            string RESULT = null;
            IAmVaultLink link = null;
            IAMObjectBrowser2 objBrowser2 = null;
            try
            {
                link = new AmVaultLinkClass();
                link.MachineName = serverName;
                link.DataStoreName = datastoreName;
                link.VaultName = vaultName;

                objBrowser2 = new AMObjectBrowserClass();
                objBrowser2.SelectedVault = link;
                // Services_Start(null) gives the throwaway facade a populated m_Svc without
                // opening a vault. The vault is opened only after a folder is picked, to turn its
                // ID into a path; any failure returns null.
                using (AmmFacade doSelect = new AmmFacade())
                {
                    doSelect.Services_Start(null);
                    objBrowser2.SelectObjectDlgEx(AMOB_DLGTYPES.AMOB_FOLDERS, handle, doSelect.m_Svc);
                    if (!String.IsNullOrEmpty(objBrowser2.SelectedItemID))
                    {
                        doSelect.OpenVault(serverName, datastoreName, vaultName, workAreaName);
                        RESULT = doSelect.GetPathFromID(objBrowser2.SelectedItemID);
                    }
                }
            }
            catch
            {
            }
            finally
            {
                SafelyReleaseObject(objBrowser2);
                objBrowser2 = null;
                SafelyReleaseObject(link);
                link = null;

                Application.VisualStyleState = System.Windows.Forms.VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled;
            }
            return RESULT;
        }

        #region COM DLL assist...

        public AMIMPORT_DETAILS Details
        {
            // Reports no extra import details to the host.
            get { return AMIMPORT_DETAILS.AMID_NONE; }
        }

        public string File
        {
            get
            {
                return fileCurrentlyBeingImported;
            }
            set
            {
                fileCurrentlyBeingImported = value;
            }
        }

        public string TemplateID
        {
            get { return ""; }
            // Reading gives "" but setting always throws.
            set { throw new Exception(LotusManagerUI.Properties.Resources.Facade_MethodNotImplementedError); }
        }

        public AMIMPORT_TYPE Type
        {
            // Reports the main import type to the host.
            get { return AMIMPORT_TYPE.AMIT_MAIN; }
        }
        #endregion

        /// <summary>
        /// True when the document type lookup by name does not throw; the item, collection and
        /// environment are released afterwards.
        /// </summary>
        public bool IsDefinedDocType(string docTypeName)
        {
            AMTableViewCollection doctypes = null;
            AMEDMEnvironment env = null;
            object key = docTypeName;
            object dt = null;
            bool RESULT = false;
            try
            {
                env = m_rep.Environment;
                doctypes = env.DocumentTypes;
                dt = doctypes.Item(ref key);
                RESULT = true;
            }
            catch
            {
            }
            finally
            {
                SafelyReleaseObject(dt);
                SafelyReleaseObject(doctypes);
                SafelyReleaseObject(env);
            }
            return (RESULT);
        }

        /// <summary>
        /// Uses the caller's environment and leaves it for the caller to release.
        /// </summary>
        private bool IsDefinedDocType(string docTypeName, AMEDMEnvironment env)
        {
            AMTableViewCollection doctypes = null;
            object key = docTypeName;
            object dt = null;
            bool RESULT = false;
            try
            {
                doctypes = env.DocumentTypes;
                dt = doctypes.Item(ref key);
                RESULT = true;
            }
            catch
            {
            }
            finally
            {
                SafelyReleaseObject(dt);
                SafelyReleaseObject(doctypes);
            }
            return (RESULT);
        }

        /// <summary>
        /// Creates the document type, with its display name equal to its name, only when it is
        /// missing. Errors are ignored, and the repository is reopened with true afterwards whether
        /// or not anything was created.
        /// </summary>
        public void CheckDocType(string docTypeName)
        {
            AMEDMEnvironment env = null;
            AMDocumentType dt = null;
            try
            {
                env = m_rep.Environment;
                if (!IsDefinedDocType(docTypeName, env))
                {
                    dt = env.NewDocumentType(docTypeName);
                    dt.DisplayName = docTypeName;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(dt);
                SafelyReleaseObject(env);
            }
            try
            {
                m_rep.ReOpen(true); // here to avoid failure-in-tx types
            }
            catch
            {
            }
        }

        private static string _lowConverter(string s)
        {
            // Lowers with the current culture; GetDocTypes lowers the names it compares in the
            // same way.
            return s.ToLower();
        }

        /// <summary>
        /// An empty list returns every document type; otherwise a type is kept when its Name or
        /// DisplayName matches a list entry ignoring case. Types whose name starts with "_" or
        /// whose availability is DOCTYPE_AVAILABLE_ALWAYS are dropped. Display names are returned,
        /// and a failure part-way returns what was collected so far.
        /// </summary>
        public List<string> GetDocTypes(List<string> internalDTNames)
        {
            AMEDMEnvironment env = null;
            AMTableViewCollection dts = null;
            List<string> RESULT = new List<string>();

            // Runs before the try, so a null list throws to the caller.
            List<string> lowerList = internalDTNames.ConvertAll<string>(_lowConverter); // lower divergence, ignore-case match

            IAMDocumentType5 curDocType5 = null;
            object key = 0;
            try
            {
                env = m_rep.Environment;
                dts = env.DocumentTypes;
                for (int i = 0; i < dts.Count(); i++)
                {
                    key = i;
                    curDocType5 = dts.Item(ref key) as IAMDocumentType5;
                    if (0 == lowerList.Count || lowerList.Contains(curDocType5.Name.ToLower()) || lowerList.Contains(curDocType5.DisplayName.ToLower()))
                    {
                        if (!curDocType5.Name.StartsWith("_") && (DOCUMENT_TYPE_AVAILABILITY.DOCTYPE_AVAILABLE_ALWAYS != curDocType5.Availability))
                        {
                            RESULT.Add(curDocType5.DisplayName);
                        }
                    }
                    SafelyReleaseObject(curDocType5);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(curDocType5); // unreferenced item - prior release
                SafelyReleaseObject(dts);
                SafelyReleaseObject(env);
            }
            return RESULT;
        }

		/// <summary>
		/// Like the private IsDefinedDocType, for reference types: uses the caller's environment
		/// and does not release it.
		/// </summary>
		private bool IsDefinedDocRefType(string docRefTypeName, AMEDMEnvironment env)
		{
			AMTableViewCollection reftypes = null;
			object key = docRefTypeName;
            object dt = null;
            bool RESULT = false;
            try
			{
				reftypes = env.DocRefTypes;
				dt = reftypes.Item(ref key);
                RESULT = true;
            }
			catch
			{
            }
			finally
			{
				SafelyReleaseObject(dt);
				SafelyReleaseObject(reftypes);
			}
            return (RESULT);
        }

        /// <summary>
        /// Creates the reference type only when it is missing, with copy-with-parent on and
        /// SetByHand off, then reopens with true. Errors in both steps are ignored.
        /// </summary>
        public void CheckDocRefType(string docRefTypeName)
        {
            AMEDMEnvironment env = null;
            AMDocRefType dr = null;
            try
            {
                env = m_rep.Environment;
                if (!IsDefinedDocRefType(docRefTypeName, env))
                {
                    dr = env.NewDocRefType(docRefTypeName);
                    dr.DisplayName = docRefTypeName;
                    dr.CopyWithParent = true;
                    dr.SetByHand = false;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(dr);
                SafelyReleaseObject(env);
            }
            try
            {
                m_rep.ReOpen(true); // here to avoid failure-in-tx types
            }
            catch
            {
            }
        }

		public bool IsDefinedDocRefType(string docRefTypeName)
		{
			try
			{
				// A reopen with true runs before the lookup, so this query also ends the current
				// transaction; its errors are ignored.
				m_rep.ReOpen(true); // here to avoid failure-in-tx types
			}
			catch
			{
			}
            AMEDMEnvironment env = null;
            AMTableViewCollection reftypes = null;
            object key = docRefTypeName;
            object dt = null;
            bool RESULT = false;
            try
			{
				env = m_rep.Environment;
				reftypes = env.DocRefTypes;
				dt = reftypes.Item(ref key);
                RESULT = true;
			}
			catch
			{
			}
			finally
			{
				SafelyReleaseObject(dt);
				SafelyReleaseObject(reftypes);
                SafelyReleaseObject(env);
			}
            return (RESULT);
        }

        /// <summary>
        /// Creates the reference type without checking for an existing one; any failure is
        /// swallowed and the reopen with true still runs.
        /// </summary>
        public void CreateDocRefType(string docRefTypeName)
        {
            AMEDMEnvironment env = null;
            AMDocRefType dr = null;
            try
            {
                env = m_rep.Environment;
                dr = env.NewDocRefType(docRefTypeName);
                dr.DisplayName = docRefTypeName;
                dr.CopyWithParent = true;
                dr.SetByHand = false;
            }
            catch (Exception)
            {
            }
            finally
            {
                SafelyReleaseObject(dr);
                SafelyReleaseObject(env);
            }
            try
            {
                m_rep.ReOpen(true); // here to avoid failure-in-tx types
            }
            catch
            {
            }
        }

        /// <summary>
        /// Reads a file kept in the vault under a display name through a helper bound to m_rep and
        /// m_Svc. Failures are logged as warnings and give null.
        /// </summary>
        public string GetAMFileInVaultLocation(string displayName)
        {
            string RESULT = null;
            AMFileInVault amfiv = null;
            try
            {
                amfiv = new AMFileInVaultClass();
                amfiv.Init(m_rep, m_Svc);
                amfiv.ReadFromVault(displayName, out RESULT);
            }
            catch (Exception e)
            {
                log.Warn(e);
            }
            finally
            {
                SafelyReleaseObject(amfiv);
            }
            return RESULT;
        }

        /// <summary>
        /// Writes the local file into the vault under the display name; failures propagate to the
        /// caller.
        /// </summary>
        public void WriteAMFileInVault(string displayName, string filePath)
        {
            AMFileInVault amfiv = null;
            try
            {
                amfiv = new AMFileInVaultClass();
                amfiv.Init(m_rep, m_Svc);
                amfiv.WriteToVault(filePath, displayName);
            }
            catch
            {
                throw;
            }
            finally
            {
                SafelyReleaseObject(amfiv);
            }
        }
        #endregion
    }
}
