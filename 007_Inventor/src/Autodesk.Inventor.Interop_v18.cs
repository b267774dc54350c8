/*
 * Declares managed views of a COM content-query object and of the cells, columns and rows of a
 * content table, so .NET code can call into a host application through IDispatch. Every interface
 * is dispatch-only, so each call is routed by its DispId rather than by member order. The query
 * object takes query XML and either returns a result string directly or reports back later through
 * the sink interface, which the class names as its event source. Table objects link to each other
 * through collections and indexers and point back to a shared ContentFamily through Parent.
 * Strings cross the boundary as BSTRs and object parameters as VARIANTs.
 */
namespace Inventor {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The runtime never builds this class's members in managed code; each extern call is forwarded
    /// to the underlying COM object. ClassInterfaceType.None means no class interface is exposed,
    /// so COM clients reach the members only through the listed interfaces. ComSourceInterfaces
    /// names ContentQuerySink as the outgoing interface whose OnCancel and OnDone calls are raised
    /// as .NET events.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("FD30BB1E-44E3-4AB5-9035-9715ABEB9649")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComSourceInterfacesAttribute("Inventor.ContentQuerySink\0\0")]
    public class ContentQueryClass : ContentQueryObject, ContentQuery, ContentQuerySink_Event {

        /// <summary>
        /// Returns nothing to the caller. Of the members shown, only the sink's OnDone carries a
        /// result string for this asynchronous form.
        /// </summary>
        [DispIdAttribute(50393089)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void StartActiveQuery([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string QueryXML);
        
        /// <summary>
        /// Unlike StartActiveQuery, this hands the result back as a BSTR return value. When the
        /// caller omits IncludingSubCategories, the C# compiler inserts true at the call site, so
        /// changing the default only affects code compiled afterward.
        /// </summary>
        [DispIdAttribute(50393090)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAsAttribute(UnmanagedType.BStr)]
        public virtual extern string StartWaitQuery([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string QueryXML, [InAttribute()] bool IncludingSubCategories = true);
        
        /// <summary>
        /// Shares its DispId with Stop on ContentQueryObject; the class and the interface must
        /// agree on every DispId or dispatch calls reach the wrong member.
        /// </summary>
        [DispIdAttribute(50393091)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Stop();
    }

    /// <summary>
    /// Dispatch interface with the same three members and DispIds as ContentQueryClass. The class
    /// is declared as implementing it, so any edit here must be matched there.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("2BF92C40-9E07-4F12-B6A3-C5DAA12D3A61")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface ContentQueryObject {

        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [DispIdAttribute(50393089)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void StartActiveQuery([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string QueryXML);
        
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [DispIdAttribute(50393090)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAsAttribute(UnmanagedType.BStr)]
        string StartWaitQuery([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string QueryXML, [InAttribute()] bool IncludingSubCategories = true);
        
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [DispIdAttribute(50393091)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Stop();
    }

    /// <summary>
    /// Outgoing callback interface: the COM object calls these methods, and the
    /// ContentQuerySink_OnCancelEventHandler and ContentQuerySink_OnDoneEventHandler delegates
    /// below mirror their signatures so subscribers can handle them as events.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("6F10D9EC-E95C-489C-A398-5B530FD1D820")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface ContentQuerySink {

        /// <summary>
        /// Takes no arguments, so a handler learns only that the query ended by cancellation, with
        /// no result XML.
        /// </summary>
        [DispIdAttribute(50393345)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnCancel();
        
        /// <summary>
        /// Delivers the query outcome as a single BSTR; the matching delegate marshals ResultXML
        /// the same way, and the two must keep the same parameter list.
        /// </summary>
        [DispIdAttribute(50393346)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnDone([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string ResultXML);
    }

    /// <summary>
    /// Not visible to COM; exists only so managed code can subscribe to the sink's OnCancel
    /// callback.
    /// </summary>
    [ComVisibleAttribute(false)]
    public delegate void ContentQuerySink_OnCancelEventHandler();

    /// <summary>
    /// Carries the same BStr marshaling as ContentQuerySink.OnDone, so the string reaches the
    /// handler unchanged in form.
    /// </summary>
    [ComVisibleAttribute(false)]
    public delegate void ContentQuerySink_OnDoneEventHandler([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string ResultXML);

    /// <summary>
    /// One cell of a content table, addressed by a row and column pair and holding its value as
    /// text.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("2F27448C-CB52-4D34-87AE-6D75E01F5623")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface ContentTableCell {

        /// <summary>
        /// Marshaled as IDispatch and typed as object, so callers must cast or use late binding to
        /// use it. The same DispId serves Application on every table interface here.
        /// </summary>
        [DispIdAttribute(2130706433)]
        object Application {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706433)]
            [return: MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>
        /// Settable as well as readable, so a cell's position is not fixed by the object alone; Row
        /// below works the same way.
        /// </summary>
        [DispIdAttribute(50421505)]
        int Column {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421505)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421505)]
            [param: InAttribute()]
            set;
        }
        
        /// <summary>
        /// Returns the owning ContentFamily; the same DispId is used for Parent on columns and
        /// rows.
        /// </summary>
        [DispIdAttribute(2130706434)]
        ContentFamily Parent {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706434)]
            [return: MarshalAsAttribute(UnmanagedType.Interface)]
            get;
        }
        
        [DispIdAttribute(50421506)]
        int Row {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421506)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421506)]
            [param: InAttribute()]
            set;
        }
        
        [DispIdAttribute(2130706435)]
        ObjectTypeEnum Type {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706435)]
            get;
        }
        
        /// <summary>
        /// Every cell value travels as a string whatever the column's DataType, so numeric data
        /// must be converted by the caller.
        /// </summary>
        [DispIdAttribute(50421507)]
        string Value {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421507)]
            [return: MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421507)]
            [param: InAttribute()]
            [param: MarshalAsAttribute(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Read-only flag reported by the COM object; nothing here sets it directly.
        /// </summary>
        [DispIdAttribute(50421508)]
        bool IsOverridden {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50421508)]
            get;
        }
    }

    /// <summary>
    /// Describes one table column: its heading, data type, optional expression and units, and an
    /// optional link to a property.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("20C36669-DC84-413C-84A7-4D0983BAD319")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface ContentTableColumn {

        [DispIdAttribute(2130706433)]
        object Application {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706433)]
            [return: MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>
        /// Shown heading, kept separate from the read-only InternalName below, which is the name
        /// passed to Add when the column was created.
        /// </summary>
        [DispIdAttribute(50422529)]
        string DisplayHeading {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422529)]
            [return: MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422529)]
            [param: InAttribute()]
            [param: MarshalAsAttribute(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Read-only here; the type is chosen once through the DataType argument of
        /// ContentTableColumns.Add.
        /// </summary>
        [DispIdAttribute(50422530)]
        ValueTypeEnum DataType {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422530)]
            get;
        }
        
        /// <summary>
        /// Passed as a VARIANT, so the setter accepts any value the COM side can interpret; no type
        /// check happens in managed code.
        /// </summary>
        [DispIdAttribute(50422531)]
        object Expression {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422531)]
            [return: MarshalAsAttribute(UnmanagedType.Struct)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422531)]
            [param: InAttribute()]
            [param: MarshalAsAttribute(UnmanagedType.Struct)]
            set;
        }
        
        /// <summary>
        /// Returns both parts of the mapping as strings through out parameters; check
        /// HasPropertyMap first to know whether a mapping exists.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50422532)]
        void GetPropertyMap([MarshalAsAttribute(UnmanagedType.BStr)] out string PropertySetId, [MarshalAsAttribute(UnmanagedType.BStr)] out string PropertyIdentifier);
        
        /// <summary>
        /// The identifier goes in as a VARIANT but GetPropertyMap hands it back as a string, so a
        /// value set as a number is read back in string form.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50422533)]
        void SetPropertyMap([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string PropertySetId, [InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object PropertyIdentifier);
        
        /// <summary>
        /// Removes the mapping set by SetPropertyMap or by Add's PropertySetId and
        /// PropertyIdentifier arguments.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50422537)]
        void ClearPropertyMap();

        /// <summary>
        /// Read-only companion to GetPropertyMap, SetPropertyMap and ClearPropertyMap.
        /// </summary>
        [DispIdAttribute(50422534)]
        bool HasPropertyMap {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422534)]
            get;
        }
        
        /// <summary>
        /// Getter is marked hidden, so type browsers do not list it, though it stays callable.
        /// </summary>
        [DispIdAttribute(50422539)]
        bool IsInvProperty {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
            [DispIdAttribute(50422539)]
            get;
        }
        
        /// <summary>
        /// Read-only after creation; it comes from the InternalName argument of Add.
        /// </summary>
        [DispIdAttribute(50422535)]
        string InternalName {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422535)]
            [return: MarshalAsAttribute(UnmanagedType.BStr)]
            get;
        }
        
        [DispIdAttribute(2130706434)]
        ContentFamily Parent {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706434)]
            [return: MarshalAsAttribute(UnmanagedType.Interface)]
            get;
        }
        
        [DispIdAttribute(2130706435)]
        ObjectTypeEnum Type {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706435)]
            get;
        }
        
        /// <summary>
        /// Typed as a VARIANT, matching the optional Units argument of Add.
        /// </summary>
        [DispIdAttribute(50422536)]
        object Units {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422536)]
            [return: MarshalAsAttribute(UnmanagedType.Struct)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422536)]
            [param: InAttribute()]
            [param: MarshalAsAttribute(UnmanagedType.Struct)]
            set;
        }
        
        /// <summary>
        /// Read and written as a plain int; this declaration puts no limit on the range.
        /// </summary>
        [DispIdAttribute(50422538)]
        int KeyColumnOrder {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422538)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422538)]
            [param: InAttribute()]
            set;
        }
    }

    /// <summary>
    /// Column collection of a content table; inheriting IEnumerable lets managed code loop over it
    /// with foreach.
    /// </summary>
    [GuidAttribute("E06998C3-E510-47D3-BE8D-2CD348F24456")]
    [ComImportAttribute()]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface ContentTableColumns : System.Collections.IEnumerable {

        /// <summary>
        /// InternalName, DisplayHeading and DataType are required; Units, Expression, PropertySetId
        /// and PropertyIdentifier are marked optional VARIANTs and set the column properties of the
        /// same names. Passing the property pair here has the same end state as calling
        /// SetPropertyMap after creation.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50423041)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        ContentTableColumn Add([InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string InternalName, [InAttribute()] [MarshalAsAttribute(UnmanagedType.BStr)] string DisplayHeading, [InAttribute()] ValueTypeEnum DataType, [OptionalAttribute()] [InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object Units, [OptionalAttribute()] [InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object Expression, [OptionalAttribute()] [InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object PropertySetId, [OptionalAttribute()] [InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object PropertyIdentifier);
        
        [DispIdAttribute(2130706433)]
        object Application {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706433)]
            [return: MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>
        /// Shares its DispId with Count on ContentTableRow.
        /// </summary>
        [DispIdAttribute(2130706438)]
        int Count {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706438)]
            get;
        }
        
        /// <summary>
        /// Returns a new ExpressionLimits object from the collection; nothing in this declaration
        /// attaches it to a column.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50423042)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        ExpressionLimits CreateExpressionLimits();
        
        /// <summary>
        /// DispId 0 makes this the default member, so late-bound callers can index the collection
        /// directly. Index is a VARIANT, so the COM side decides which key types it accepts.
        /// </summary>
        [DispIdAttribute(0)]
        ContentTableColumn this[[InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object Index] {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(0)]
            [return: MarshalAsAttribute(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// DispId -4 marks the standard enumerator member; the custom marshaler turns the returned
        /// IEnumVARIANT into an IEnumerator for foreach. The marshaler type string is split into
        /// two joined literals and must stay exact.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FRestricted)]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Custo" +
            "mMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();

        [DispIdAttribute(2130706435)]
        ObjectTypeEnum Type {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706435)]
            get;
        }
    }

    /// <summary>
    /// One table row; enumerating it walks its cells, and the default indexer returns a cell.
    /// </summary>
    [GuidAttribute("1C310044-05CF-4B79-9829-FE41BD1EB1A6")]
    [ComImportAttribute()]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface ContentTableRow : System.Collections.IEnumerable {

        [DispIdAttribute(2130706433)]
        object Application {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706433)]
            [return: MarshalAsAttribute(UnmanagedType.IDispatch)]
            get;
        }
        
        [DispIdAttribute(2130706438)]
        int Count {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706438)]
            get;
        }
        
        /// <summary>
        /// Removes the row through the COM object; the managed reference held by the caller is not
        /// cleared by this call.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50422017)]
        void Delete();

        /// <summary>
        /// Read-only position of the row in its table.
        /// </summary>
        [DispIdAttribute(50422018)]
        int Index {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422018)]
            get;
        }
        
        /// <summary>
        /// Both readable and writable, unlike Index, so a row can be switched in place without
        /// deleting it.
        /// </summary>
        [DispIdAttribute(50422019)]
        bool IsSuppressed {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422019)]
            get;
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422019)]
            [param: InAttribute()]
            set;
        }
        
        /// <summary>
        /// Like the column collection's indexer, this takes a VARIANT key and is the default member
        /// because its DispId is 0.
        /// </summary>
        [DispIdAttribute(0)]
        ContentTableCell this[[InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object Index] {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(0)]
            [return: MarshalAsAttribute(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Same enumerator pattern and marshaler string as ContentTableColumns.GetEnumerator; the
        /// two must be kept in step.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FRestricted)]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Custo" +
            "mMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
        
        [DispIdAttribute(2130706434)]
        ContentFamily Parent {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706434)]
            [return: MarshalAsAttribute(UnmanagedType.Interface)]
            get;
        }
        
        [DispIdAttribute(2130706435)]
        ObjectTypeEnum Type {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(2130706435)]
            get;
        }
        
        /// <summary>
        /// Read-only; the row interface offers no setter for it.
        /// </summary>
        [DispIdAttribute(50422020)]
        string InternalName {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422020)]
            [return: MarshalAsAttribute(UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// Read-only identifier string for the row, separate from InternalName.
        /// </summary>
        [DispIdAttribute(50422021)]
        string ContentIdentifier {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispIdAttribute(50422021)]
            [return: MarshalAsAttribute(UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// Returns a cell's value as a BSTR without fetching a ContentTableCell first. CellIndex is
        /// a VARIANT, and CustomInput is marked optional, so callers may leave it out.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispIdAttribute(50422022)]
        [return: MarshalAsAttribute(UnmanagedType.BStr)]
        string GetCellValue([InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object CellIndex, [OptionalAttribute()] [InAttribute()] [MarshalAsAttribute(UnmanagedType.Struct)] object CustomInput);
    }
}
