/*
 * Declares a dispatch event interface that a COM source raises through IDispatch by DispId, one
 * delegate type per event, and a hidden sink class that implements the interface and forwards each
 * call to a matching public delegate field. The sink has no generated class interface, so COM
 * reaches its methods only through _DBtrvmacEvents. A new sink has every delegate null and its
 * cookie at 0; a call whose delegate is null returns at once, so any ref argument goes back to the
 * source as it came in. Handlers receive ref arguments by reference, so what they write is what
 * the source reads after the call.
 */
namespace BtrvoleproLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>Event interface for Btrvmac</summary>
    [Guid("CD7073DA-C8C3-11D1-BD49-0040F6B8FA6B")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _DBtrvmacEvents
    {
        
        /// <summary>
        /// Dispatch calls are matched by DispId, not by name or slot order, so the DispIds here
        /// must match the source's type library; PreserveSig keeps each signature as declared
        /// instead of turning it into an HRESULT-returning form.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(1)]
        void Reposition();
        
        /// <summary>
        /// Both arguments are by reference: whatever the handler stores in Action or Save is what
        /// the source reads once the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(2)]
        void Validate(ref short Action, ref short Save);
        
        /// <summary>
        /// DataError arrives by value and can only be read; Response is by reference, so only it
        /// carries a reply back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(3)]
        void DataError(short DataError, ref short Response);
        
        /// <summary>
        /// OpenStatus is by value, so the handler can only read the status the source reports.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(4)]
        void OpenRecordSource(short OpenStatus);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(5)]
        void WriteToDatabase(ref short fCancel);
        
        /// <summary>
        /// fCancel is by reference; a handler that leaves it alone returns the value the source
        /// passed in.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(6)]
        void ExportRecord(int CurrentRecordNum, ref short fCancel);
        
        /// <summary>
        /// FieldValue is marshaled as a VARIANT and passed by reference, so a handler can read the
        /// field's value and replace it, even with an object of another type, before the source
        /// continues; FieldName arrives as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(7)]
        void ExportField([MarshalAs(UnmanagedType.BStr)] string FieldName, short FieldOrdinal, int CurrentRecordNum, [MarshalAs(UnmanagedType.Struct)] ref object FieldValue);
        
        /// <summary>
        /// Reports an error code for a whole record, while ExportFieldError below adds the field's
        /// name and ordinal for a single field.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(8)]
        void ExportError(int CurrentRecordNum, short DBError, ref short fCancel);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(9)]
        void ExportFieldError([MarshalAs(UnmanagedType.BStr)] string FieldName, short FieldOrdinal, int CurrentRecordNum, short DBError, ref short fCancel);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(10)]
        void ImportRecord(int CurrentRecordNum, ref short fCancel);
        
        /// <summary>
        /// Same shape as ExportField: the VARIANT in FieldValue can be read and overwritten by the
        /// handler.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(11)]
        void ImportField([MarshalAs(UnmanagedType.BStr)] string FieldName, short FieldOrdinal, int CurrentRecordNum, [MarshalAs(UnmanagedType.Struct)] ref object FieldValue);
        
        /// <summary>
        /// Import counterpart of ExportError with the same arguments: record number, error code and
        /// a by-reference cancel flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(12)]
        void ImportError(int CurrentRecordNum, short DBError, ref short fCancel);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(13)]
        void ImportFieldError([MarshalAs(UnmanagedType.BStr)] string FieldName, short FieldOrdinal, int CurrentRecordNum, short DBError, ref short fCancel);

        /// <summary>
        /// Unlike the other error events, this one gives an int error code and a message string,
        /// and answers through Response rather than fCancel.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(14)]
        void ExportDataError(int CurrentRecordNum, int ExpError, [MarshalAs(UnmanagedType.BStr)] string strError, ref short Response);
        
        /// <summary>
        /// DispIds -605, -606 and -607 are the standard stock mouse events (down, move, up); x and
        /// y are typed as OLE pixel coordinates through ComAliasName.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(-607)]
        void MouseUp(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(-605)]
        void MouseDown(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        [DispId(-606)]
        void MouseMove(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
    }
    /// <summary>
    /// Each delegate mirrors one interface method with the same parameter order and ref modifiers,
    /// so a sink method can pass its arguments straight through; the marshaling attributes stay on
    /// the interface, where the COM call is converted.
    /// </summary>
    public delegate void _DBtrvmacEvents_RepositionEventHandler();
    public delegate void _DBtrvmacEvents_ValidateEventHandler(ref short Action, ref short Save);
    public delegate void _DBtrvmacEvents_DataErrorEventHandler(short DataError, ref short Response);
    public delegate void _DBtrvmacEvents_OpenRecordSourceEventHandler(short OpenStatus);
    public delegate void _DBtrvmacEvents_WriteToDatabaseEventHandler(ref short fCancel);
    public delegate void _DBtrvmacEvents_ExportRecordEventHandler(int CurrentRecordNum, ref short fCancel);
    /// <summary>
    /// FieldValue is a ref object, so a handler's assignment reaches the sink's parameter and from
    /// there the VARIANT the source reads.
    /// </summary>
    public delegate void _DBtrvmacEvents_ExportFieldEventHandler(string FieldName, short FieldOrdinal, int CurrentRecordNum, ref object FieldValue);
    public delegate void _DBtrvmacEvents_ExportErrorEventHandler(int CurrentRecordNum, short DBError, ref short fCancel);
    public delegate void _DBtrvmacEvents_ExportFieldErrorEventHandler(string FieldName, short FieldOrdinal, int CurrentRecordNum, short DBError, ref short fCancel);
    public delegate void _DBtrvmacEvents_ImportRecordEventHandler(int CurrentRecordNum, ref short fCancel);
    public delegate void _DBtrvmacEvents_ImportFieldEventHandler(string FieldName, short FieldOrdinal, int CurrentRecordNum, ref object FieldValue);
    public delegate void _DBtrvmacEvents_ImportErrorEventHandler(int CurrentRecordNum, short DBError, ref short fCancel);
    public delegate void _DBtrvmacEvents_ImportFieldErrorEventHandler(string FieldName, short FieldOrdinal, int CurrentRecordNum, short DBError, ref short fCancel);
    public delegate void _DBtrvmacEvents_ExportDataErrorEventHandler(int CurrentRecordNum, int ExpError, string strError, ref short Response);
    public delegate void _DBtrvmacEvents_MouseUpEventHandler(short Button, short Shift, int x, int y);
    public delegate void _DBtrvmacEvents_MouseDownEventHandler(short Button, short Shift, int x, int y);
    public delegate void _DBtrvmacEvents_MouseMoveEventHandler(short Button, short Shift, int x, int y);
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed partial class _DBtrvmacEvents_SinkHelper : _DBtrvmacEvents
    {
        /// <summary>
        /// Every sink method follows this pattern: call the delegate if one is set, otherwise
        /// return doing nothing. Each delegate is a single field, so assigning it replaces any
        /// earlier handler unless the caller combines delegates first.
        /// </summary>
        public void Reposition()
        {
            if (m_RepositionDelegate != null)
                {
                m_RepositionDelegate();
                return;
            }
            return;
        }
        /// <summary>
        /// With no handler, ref values round-trip untouched: if the source calls with Action = 1
        /// and Save = 0 while m_ValidateDelegate is null, it reads back 1 and 0. With a multicast
        /// delegate, each handler sees the value the previous one left, and the last write wins.
        /// </summary>
        public void Validate(ref short a, ref short b)
        {
            if (m_ValidateDelegate != null)
                {
                m_ValidateDelegate(ref a, ref b);
                return;
            }
            return;
        }
        public void DataError(short a, ref short b)
        {
            if (m_DataErrorDelegate != null)
                {
                m_DataErrorDelegate(a, ref b);
                return;
            }
            return;
        }
        public void OpenRecordSource(short a)
        {
            if (m_OpenRecordSourceDelegate != null)
                {
                m_OpenRecordSourceDelegate(a);
                return;
            }
            return;
        }
        /// <summary>
        /// a is the by-reference cancel flag; the delegate's write to it is the only way this
        /// method changes what the source sees.
        /// </summary>
        public void WriteToDatabase(ref short a)
        {
            if (m_WriteToDatabaseDelegate != null)
                {
                m_WriteToDatabaseDelegate(ref a);
                return;
            }
            return;
        }
        public void ExportRecord(int a, ref short b)
        {
            if (m_ExportRecordDelegate != null)
                {
                m_ExportRecordDelegate(a, ref b);
                return;
            }
            return;
        }
        /// <summary>
        /// a, b, c and d are the field name, ordinal, record number and VARIANT value in interface
        /// order; only d flows back to the source.
        /// </summary>
        public void ExportField(string a, short b, int c, ref object d)
        {
            if (m_ExportFieldDelegate != null)
                {
                m_ExportFieldDelegate(a, b, c, ref d);
                return;
            }
            return;
        }
        public void ExportError(int a, short b, ref short c)
        {
            if (m_ExportErrorDelegate != null)
                {
                m_ExportErrorDelegate(a, b, ref c);
                return;
            }
            return;
        }
        /// <summary>
        /// Field name, ordinal, record number and error code go to the handler by value; only the
        /// cancel flag e is by reference.
        /// </summary>
        public void ExportFieldError(string a, short b, int c, short d, ref short e)
        {
            if (m_ExportFieldErrorDelegate != null)
                {
                m_ExportFieldErrorDelegate(a, b, c, d, ref e);
                return;
            }
            return;
        }
        /// <summary>
        /// Same forwarding as ExportRecord, with a the record number and b the by-reference cancel
        /// flag.
        /// </summary>
        public void ImportRecord(int a, ref short b)
        {
            if (m_ImportRecordDelegate != null)
                {
                m_ImportRecordDelegate(a, ref b);
                return;
            }
            return;
        }
        public void ImportField(string a, short b, int c, ref object d)
        {
            if (m_ImportFieldDelegate != null)
                {
                m_ImportFieldDelegate(a, b, c, ref d);
                return;
            }
            return;
        }
        public void ImportError(int a, short b, ref short c)
        {
            if (m_ImportErrorDelegate != null)
                {
                m_ImportErrorDelegate(a, b, ref c);
                return;
            }
            return;
        }
        public void ImportFieldError(string a, short b, int c, short d, ref short e)
        {
            if (m_ImportFieldErrorDelegate != null)
                {
                m_ImportFieldErrorDelegate(a, b, c, d, ref e);
                return;
            }
            return;
        }
        /// <summary>
        /// b is the int error code and c the message string; d is the response flag that flows
        /// back.
        /// </summary>
        public void ExportDataError(int a, int b, string c, ref short d)
        {
            if (m_ExportDataErrorDelegate != null)
                {
                m_ExportDataErrorDelegate(a, b, c, ref d);
                return;
            }
            return;
        }
        /// <summary>
        /// Mouse events carry no ref arguments, so the sink can only report them; nothing a handler
        /// does changes what the source receives.
        /// </summary>
        public void MouseUp(short a, short b, int c, int d)
        {
            if (m_MouseUpDelegate != null)
                {
                m_MouseUpDelegate(a, b, c, d);
                return;
            }
            return;
        }
        public void MouseDown(short a, short b, int c, int d)
        {
            if (m_MouseDownDelegate != null)
                {
                m_MouseDownDelegate(a, b, c, d);
                return;
            }
            return;
        }
        public void MouseMove(short a, short b, int c, int d)
        {
            if (m_MouseMoveDelegate != null)
                {
                m_MouseMoveDelegate(a, b, c, d);
                return;
            }
            return;
        }
        /// <summary>
        /// Only the constructor writes this field in this class, setting it to 0; since it is
        /// public, any other value is stored by code outside the sink.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// One public field per event; a null field means that event is ignored, and code holding
        /// the sink can set or clear a handler at any time by assigning the field.
        /// </summary>
        public _DBtrvmacEvents_RepositionEventHandler m_RepositionDelegate;
        public _DBtrvmacEvents_ValidateEventHandler m_ValidateDelegate;
        public _DBtrvmacEvents_DataErrorEventHandler m_DataErrorDelegate;
        public _DBtrvmacEvents_OpenRecordSourceEventHandler m_OpenRecordSourceDelegate;
        public _DBtrvmacEvents_WriteToDatabaseEventHandler m_WriteToDatabaseDelegate;
        public _DBtrvmacEvents_ExportRecordEventHandler m_ExportRecordDelegate;
        public _DBtrvmacEvents_ExportFieldEventHandler m_ExportFieldDelegate;
        public _DBtrvmacEvents_ExportErrorEventHandler m_ExportErrorDelegate;
        public _DBtrvmacEvents_ExportFieldErrorEventHandler m_ExportFieldErrorDelegate;
        public _DBtrvmacEvents_ImportRecordEventHandler m_ImportRecordDelegate;
        public _DBtrvmacEvents_ImportFieldEventHandler m_ImportFieldDelegate;
        public _DBtrvmacEvents_ImportErrorEventHandler m_ImportErrorDelegate;
        public _DBtrvmacEvents_ImportFieldErrorEventHandler m_ImportFieldErrorDelegate;
        public _DBtrvmacEvents_ExportDataErrorEventHandler m_ExportDataErrorDelegate;
        public _DBtrvmacEvents_MouseUpEventHandler m_MouseUpDelegate;
        public _DBtrvmacEvents_MouseDownEventHandler m_MouseDownDelegate;
        public _DBtrvmacEvents_MouseMoveEventHandler m_MouseMoveDelegate;
        #region .ctor
        /// <summary>
        /// The constructor is internal, so only code in this assembly creates sinks; it starts with
        /// the cookie at 0 and every handler null, so a new sink ignores every event until a
        /// delegate is assigned. These assignments match the default values the fields would have
        /// anyway.
        /// </summary>
        internal _DBtrvmacEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_RepositionDelegate = null;
            m_ValidateDelegate = null;
            m_DataErrorDelegate = null;
            m_OpenRecordSourceDelegate = null;
            m_WriteToDatabaseDelegate = null;
            m_ExportRecordDelegate = null;
            m_ExportFieldDelegate = null;
            m_ExportErrorDelegate = null;
            m_ExportFieldErrorDelegate = null;
            m_ImportRecordDelegate = null;
            m_ImportFieldDelegate = null;
            m_ImportErrorDelegate = null;
            m_ImportFieldErrorDelegate = null;
            m_ExportDataErrorDelegate = null;
            m_MouseUpDelegate = null;
            m_MouseDownDelegate = null;
            m_MouseMoveDelegate = null;
        }
        #endregion
    }
}
