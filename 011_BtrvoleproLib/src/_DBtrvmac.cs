/*
 * Declares a COM dispatch interface so .NET code can drive a component through late-bound
 * IDispatch calls, with members named for record navigation, file and index creation, dictionaries
 * and field access. No member has a managed body. The runtime turns each call into
 * IDispatch::Invoke with that member's DispId, sends strings as BSTR and object parameters as
 * VARIANT, and converts results back. Positions, buffers and settings live inside the COM object
 * between calls, because most members take few or no arguments. Property accessors appear as
 * get_/set_ method pairs that share one DispId, and each setter takes the stored value as its last
 * argument.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace BtrvoleproLib
{
	/// <summary>
	/// FDispatchable marks the interface as derived from IDispatch, and FHidden keeps it out of
	/// type-library browsers. InterfaceIsIDispatch makes the runtime dispatch every call by DispId,
	/// not by vtable slot. Because of that, the order of members here has no effect, but each
	/// DispId must match the number the component publishes, or the call reaches a different member
	/// or fails.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("CD7073DB-C8C3-11D1-BD49-0040F6B8FA6B")]
	[ComImport]
	public interface _DBtrvmac
	{
		/// <summary>
		/// InternalCall with MethodCodeType.Runtime means this method has no IL and the runtime's
		/// COM call path supplies its body. The short result is the value the component returns.
		/// GetErrorString takes a short code, the same type that Delete and most members here
		/// return.
		/// </summary>
		[DispId(77)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short Delete();

		/// <summary>
		/// BeginTrans, CommitTrans and Rollback are three independent dispatch calls with no
		/// managed state between them. This declaration enforces no link between them, so any
		/// pairing of a begin with a commit or rollback is kept inside the COM object.
		/// </summary>
		[DispId(78)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short BeginTrans();

		[DispId(79)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short CommitTrans();

		[DispId(80)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short Rollback();

		/// <summary>
		/// The four Move methods take no arguments, so what they move over is state held inside the
		/// COM object. Calls made through the same instance share that state, and calls through
		/// another instance do not.
		/// </summary>
		[DispId(81)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short MoveFirst();

		[PreserveSig]
		[DispId(82)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short MoveNext();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(83)]
		short MovePrevious();

		[PreserveSig]
		[DispId(84)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short MoveLast();

		/// <summary>
		/// Open and Close take no parameters. Any file name, mode or owner they use must already be
		/// held by the object before the call.
		/// </summary>
		[PreserveSig]
		[DispId(85)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short Open();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(86)]
		[PreserveSig]
		short Close();

		/// <summary>
		/// Criteria is marshalled as a BSTR, and a null C# string is sent as a null BSTR. Its
		/// syntax is read by the component, not checked here. FindNext, FindPrevious and FindLast
		/// use the same single-string shape.
		/// </summary>
		[PreserveSig]
		[DispId(87)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short FindFirst([MarshalAs(UnmanagedType.BStr)] string Criteria);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(88)]
		[PreserveSig]
		short FindNext([MarshalAs(UnmanagedType.BStr)] string Criteria);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(89)]
		short FindPrevious([MarshalAs(UnmanagedType.BStr)] string Criteria);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(90)]
		[PreserveSig]
		short FindLast([MarshalAs(UnmanagedType.BStr)] string Criteria);

		/// <summary>
		/// Update and UpdateRecord are separate DispIds (91 and 103), so they are distinct members
		/// of the component even though neither takes arguments.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(91)]
		short Update();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(92)]
		[PreserveSig]
		short ClearOwner();

		[PreserveSig]
		[DispId(93)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short Stop();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(94)]
		[PreserveSig]
		short Reset();

		/// <summary>
		/// BTRV_OVERWRITE is passed as its underlying integer. Any value cast to the enum,
		/// including one with no named member, reaches the component as it is. CopyFile at DispId
		/// 97 has the same signature.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(95)]
		[PreserveSig]
		short CloneFile([MarshalAs(UnmanagedType.BStr)] string FileName, BTRV_OVERWRITE CreationFlag);

		[DispId(96)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short ClearFile();

		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(97)]
		short CopyFile([MarshalAs(UnmanagedType.BStr)] string FileName, BTRV_OVERWRITE CreationFlag);

		/// <summary>
		/// The result arrives as a VARIANT and is unwrapped to object. Its CLR type follows the
		/// VARIANT type the component sets, so callers test the type before casting. Offset and
		/// NumBytes are signed 32-bit values.
		/// </summary>
		[DispId(98)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetChunk(int Offset, int NumBytes);

		/// <summary>
		/// ChunkData goes out as a VARIANT under the standard object-to-VARIANT rules: a string
		/// becomes a BSTR and a byte[] becomes a SAFEARRAY of bytes. SetChunk uses the same
		/// conversion and adds an int Offset.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(99)]
		short AppendChunk([MarshalAs(UnmanagedType.Struct)] object ChunkData);

		/// <summary>
		/// Two owner strings travel as separate BSTRs, and BTRVOWNER_ENCRYPT is passed as its
		/// integer value. SetDictionaryOwner at DispId 151 takes a single owner string plus the
		/// same enum.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(100)]
		short SetOwner([MarshalAs(UnmanagedType.BStr)] string OwnerName, [MarshalAs(UnmanagedType.BStr)] string OwnerName2, BTRVOWNER_ENCRYPT Encryption);

		/// <summary>
		/// FileList is one BSTR, not an array, so several names must be packed into that single
		/// string in whatever form the component expects.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(101)]
		short ContinuousOperation([MarshalAs(UnmanagedType.BStr)] string FileList, BTRV_CONTMODE Mode);

		[DispId(102)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short SetChunk([MarshalAs(UnmanagedType.Struct)] object Chunk, int Offset);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(103)]
		[PreserveSig]
		short UpdateRecord();

		/// <summary>
		/// AddNew and Edit return void, so they report no status value. A failure can only come
		/// back as a failing HRESULT from the dispatch call, which the interop layer raises as an
		/// exception.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(104)]
		[PreserveSig]
		void AddNew();

		[DispId(105)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Edit();

		/// <summary>
		/// NewPosition is by reference, so it is sent as a VARIANT that points at the caller's int.
		/// The component can write a value back into it, and its value on entry is also visible to
		/// the component.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(106)]
		short SeekRecord(int Move, BTRVSEEK_FLAGS Origin, ref int NewPosition);

		/// <summary>
		/// Address is typed object and goes over as a VARIANT, not a raw pointer. BytesRead is by
		/// reference so the component can report a count back into the caller's variable.
		/// WriteRecord mirrors this with BytesToWrite and BytesWritten.
		/// </summary>
		[DispId(107)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short ReadRecord([MarshalAs(UnmanagedType.Struct)] object Address, int BytesToRead, ref int BytesRead);

		[DispId(108)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short WriteRecord([MarshalAs(UnmanagedType.Struct)] object Address, int BytesToWrite, ref int BytesWritten);

		/// <summary>
		/// PageSize, FileFlags, NumDupPtrs and Preallocation are 16-bit. Casting a larger int to
		/// short wraps in an unchecked context: 40000 becomes 40000 - 65536 = -25536. Range checks
		/// therefore belong before the cast. NewTableDef, by contrast, takes FileFlags as an int.
		/// </summary>
		[PreserveSig]
		[DispId(109)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short CreateTable([MarshalAs(UnmanagedType.BStr)] string Database, [MarshalAs(UnmanagedType.BStr)] string TableName, [MarshalAs(UnmanagedType.BStr)] string DatabaseOwner, [MarshalAs(UnmanagedType.BStr)] string FilePathName, short PageSize, short FileFlags, short NumDupPtrs, short Preallocation, BTRV_OVERWRITE CreationFlag);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(110)]
		short Requery();

		/// <summary>
		/// Scroll and GetScrollPos use the same Numerator and Denominator pair. Scroll passes the
		/// pair in by value, and GetScrollPos fills it through two by-reference ints.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(111)]
		short Scroll(int Numerator, int Denominator);

		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(112)]
		short GetScrollPos(ref int Numerator, ref int Denominator);

		/// <summary>
		/// NumRecs is a signed 32-bit int, so negative counts can be expressed in the call. The
		/// component decides what it does with them.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(113)]
		short MoveNumRecs(int NumRecs);

		/// <summary>
		/// GetRecord and SetRecord have the same shape as ReadRecord and WriteRecord but separate
		/// DispIds (114 and 115). SetRecord has no by-reference count to report back.
		/// </summary>
		[DispId(114)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short GetRecord([MarshalAs(UnmanagedType.Struct)] object Address, int BytesToRead, ref int BytesRead);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(115)]
		short SetRecord([MarshalAs(UnmanagedType.Struct)] object Address, int BytesToWrite);

		/// <summary>
		/// O is a BSTR and k1 is required. k2 through k9 are marked optional, so one call can carry
		/// up to nine VARIANT values. C# callers may omit the optional ones, and the compiler then
		/// passes Type.Missing for each.
		/// </summary>
		[DispId(116)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void Seek([MarshalAs(UnmanagedType.BStr)] string O, [MarshalAs(UnmanagedType.Struct)] object k1, [Optional, MarshalAs(UnmanagedType.Struct)] object k2, [Optional, MarshalAs(UnmanagedType.Struct)] object k3, [Optional, MarshalAs(UnmanagedType.Struct)] object k4, [Optional, MarshalAs(UnmanagedType.Struct)] object k5, [Optional, MarshalAs(UnmanagedType.Struct)] object k6, [Optional, MarshalAs(UnmanagedType.Struct)] object k7, [Optional, MarshalAs(UnmanagedType.Struct)] object k8, [Optional, MarshalAs(UnmanagedType.Struct)] object k9);

		/// <summary>
		/// ClearInsertCache and FlushInsertCache take no arguments. Any cache they act on is held
		/// by the COM object, so both calls must go through the same instance that filled it.
		/// </summary>
		[DispId(117)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short ClearInsertCache();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(118)]
		short FlushInsertCache();

		/// <summary>
		/// NumRows is an int. The rows come back as one VARIANT unwrapped to object, so its shape,
		/// such as an array, depends on what the component builds.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Struct)]
		[PreserveSig]
		[DispId(119)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		object GetRows(int NumRows);

		/// <summary>
		/// vt is 16-bit, the same width as the type tag inside a VARIANT. Offset, Size and ByType
		/// are 32-bit. The result is again a VARIANT unwrapped to object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(120)]
		object GetChunkType(int Offset, int Size, short vt, int ByType);

		/// <summary>
		/// Index is typed object here, while get_FieldName takes an int. The component decides
		/// which VARIANT types it accepts for Index. SetFieldChunk, GetFieldChunkType and
		/// AppendFieldChunk use the same object Index.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(121)]
		object GetFieldChunk([MarshalAs(UnmanagedType.Struct)] object Index, int Offset, int NumBytes);

		[PreserveSig]
		[DispId(122)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short SetFieldChunk([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.Struct)] object Var, int Offset);

		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(123)]
		object GetFieldChunkType([MarshalAs(UnmanagedType.Struct)] object Index, int Offset, int Size, short vt, int ByType);

		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(124)]
		short AppendFieldChunk([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.Struct)] object Var);

		/// <summary>
		/// CancelUpdate and UpdateControls return void, so, as with AddNew and Edit, any failure
		/// surfaces only as an exception from the dispatch call.
		/// </summary>
		[PreserveSig]
		[DispId(125)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void CancelUpdate();

		[PreserveSig]
		[DispId(126)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void UpdateControls();

		/// <summary>
		/// BookMark is optional and typed object. If a C# caller omits it, Type.Missing is sent.
		/// Rows is a signed int.
		/// </summary>
		[DispId(127)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void MoveRows(int Rows, [Optional, MarshalAs(UnmanagedType.Struct)] object BookMark);

		/// <summary>
		/// ReadBytes takes NumBytes as an int, but WriteBytes takes NumBytes as an optional object.
		/// The two counts are therefore marshalled differently: one as a plain integer and one as a
		/// VARIANT.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(128)]
		object ReadBytes(int NumBytes);

		[PreserveSig]
		[DispId(129)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void WriteBytes([MarshalAs(UnmanagedType.Struct)] object DataBytes, [Optional, MarshalAs(UnmanagedType.Struct)] object NumBytes);

		/// <summary>
		/// ClearCreationSpecs, ClearFileSpecs, ClearCollateSpecs and ClearKeySpecs are void calls
		/// with no arguments, each at its own DispId (130 to 133). Whatever they clear lives in the
		/// COM object.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(130)]
		void ClearCreationSpecs();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(131)]
		void ClearFileSpecs();

		[DispId(132)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void ClearCollateSpecs();

		[DispId(133)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void ClearKeySpecs();

		/// <summary>
		/// The bool results of the Collate and Specs methods come back as VARIANT_BOOL, where true
		/// is -1 and false is 0. The interop layer maps this to a CLR bool, so callers test it
		/// directly rather than comparing with an integer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(134)]
		[PreserveSig]
		bool CollateFileSpecs([MarshalAs(UnmanagedType.BStr)] string FileName);

		[DispId(135)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		bool CollateLocaleSpecs(int CountryId, int CodePage);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(136)]
		[PreserveSig]
		bool CollateSpecs([MarshalAs(UnmanagedType.BStr)] string SequenceName, [MarshalAs(UnmanagedType.Struct)] object ColateSequence);

		/// <summary>
		/// PageSize is the BTRVPAGE_SIZE enum and is sent as its integer, while RecLength is an
		/// int. NumIndexes, FileFlags, Allocation and NumDuplicatePtrs are 16-bit and follow the
		/// same wrap rule as CreateTable's short parameters.
		/// </summary>
		[DispId(137)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		bool FileSpecs(int RecLength, BTRVPAGE_SIZE PageSize, short NumIndexes, short FileFlags, short Allocation, short NumDuplicatePtrs);

		/// <summary>
		/// KeyPosition and KeyLength are 32-bit. KeyFlags, NullValue, AssignedKeyNumber and
		/// ACSNumber are shorts, and ExtendedKeyType is the BTRVKEY_TYPES enum passed as its
		/// integer.
		/// </summary>
		[DispId(138)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		bool KeySpecs(int KeyPosition, int KeyLength, short KeyFlags, BTRVKEY_TYPES ExtendedKeyType, short NullValue, short AssignedKeyNumber, short ACSNumber);

		/// <summary>
		/// fOverWriteFlag takes the same BTRV_OVERWRITE enum as CloneFile and CopyFile.
		/// CreateDictionary uses it the same way.
		/// </summary>
		[DispId(139)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short CreateFile([MarshalAs(UnmanagedType.BStr)] string FilePathName, BTRV_OVERWRITE fOverWriteFlag);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(140)]
		short DropIndex(short IndexToDrop);

		[DispId(141)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short CreateDictionary([MarshalAs(UnmanagedType.BStr)] string DictionaryPath, BTRV_OVERWRITE fOverWriteFlag);

		/// <summary>
		/// OpenDictionary takes a path and an owner string as two BSTRs. CloseDictionary (DispId
		/// 163) and ClearDictionaryOwner take no arguments, so they act on state this instance
		/// already holds.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(142)]
		short OpenDictionary([MarshalAs(UnmanagedType.BStr)] string DictionaryPath, [MarshalAs(UnmanagedType.BStr)] string OwnerName);

		/// <summary>
		/// TableCount returns an int. get_TableName, get_TableAttributes and get_TableLocation each
		/// take an int Index, the same integer type as this count.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(143)]
		int TableCount();

		[DispId(144)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short DropTableDef([MarshalAs(UnmanagedType.BStr)] string TableName);

		[PreserveSig]
		[DispId(145)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short CommitTableDef();

		[DispId(146)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short ClearDictionaryOwner();

		/// <summary>
		/// NewTableDef, AddFieldDef and AddIndexDef take all their sizes, offsets and flags as
		/// 32-bit ints. DropIndexDef mixes types: a short IndexNumber and an int ReorderIndexes.
		/// </summary>
		[PreserveSig]
		[DispId(147)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short NewTableDef([MarshalAs(UnmanagedType.BStr)] string TableName, [MarshalAs(UnmanagedType.BStr)] string FileLocation, int FileFlags, int RecSize, int MaxRecSize);

		[DispId(148)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short AddFieldDef([MarshalAs(UnmanagedType.BStr)] string FieldName, int FieldType, int FieldOffset, int FieldLength, int Decimal);

		[DispId(149)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short AddIndexDef([MarshalAs(UnmanagedType.BStr)] string FieldName, [MarshalAs(UnmanagedType.BStr)] string IndexName, int Index, int Segment, int Flags);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(150)]
		short DropIndexDef([MarshalAs(UnmanagedType.BStr)] string TableName, short IndexNumber, int ReorderIndexes);

		[DispId(151)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short SetDictionaryOwner([MarshalAs(UnmanagedType.BStr)] string OwnerName, BTRVOWNER_ENCRYPT Encrypt);

		/// <summary>
		/// NewKeyNumber is a by-reference short, so the component can write a key number back into
		/// the caller's variable. AssignKeyNumber is an int passed by value.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(152)]
		short CreateIndex(ref short NewKeyNumber, int AssignKeyNumber);

		/// <summary>
		/// Operation is a BSTR that the component reads. The short result is returned like the
		/// other status-style members.
		/// </summary>
		[DispId(153)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short GetData([MarshalAs(UnmanagedType.BStr)] string Operation);

		/// <summary>
		/// GetRecordBytes takes Offset and NumBytes as ints. SetRecordBytes makes both optional
		/// objects, so a C# caller may omit them and Type.Missing is sent in their place.
		/// </summary>
		[DispId(154)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetRecordBytes(int Offset, int NumBytes);

		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(155)]
		void SetRecordBytes([MarshalAs(UnmanagedType.Struct)] object DataBytes, [Optional, MarshalAs(UnmanagedType.Struct)] object Offset, [Optional, MarshalAs(UnmanagedType.Struct)] object NumBytes);

		[DispId(156)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short InsertRecord();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(157)]
		short RefreshCurrent();

		[DispId(158)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		void ClearBuffer();

		/// <summary>
		/// Unlock takes a BTRV_UNLOCKTYPE value, UnlockRecord takes a bookmark VARIANT, and
		/// LockRecord takes a BTRV_LOCKING value. Each enum goes over as its integer.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(159)]
		short Unlock(BTRV_UNLOCKTYPE UnlockType);

		[DispId(160)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short UnlockRecord([MarshalAs(UnmanagedType.Struct)] object BookMark);

		[PreserveSig]
		[DispId(161)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short LockRecord(BTRV_LOCKING LockType);

		/// <summary>
		/// Shutdown takes no arguments and returns a short like the other status-style members.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(162)]
		short Shutdown();

		[DispId(163)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short CloseDictionary();

		/// <summary>
		/// SetSize takes the record size as an int, and GetSize returns an int of the same width.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(164)]
		short SetSize(int RecordSize);

		[DispId(165)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		int GetSize();

		/// <summary>
		/// The message comes back as a BSTR and is converted to a managed string. A null BSTR from
		/// the component arrives as null.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(166)]
		string GetErrorString(short ErrorCode);

		/// <summary>
		/// get_Field and set_Field share DispId 168. The getter is invoked as a property get, and
		/// the setter as a property put with p1 as the value stored under Index. They are declared
		/// as plain methods and are called by name, not with indexer syntax.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Struct)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(168)]
		[SpecialName]
		object get_Field([MarshalAs(UnmanagedType.Struct)] object Index);

		[DispId(168)]
		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void set_Field([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.Struct)] object p1);

		/// <summary>
		/// get_FieldValue and set_FieldValue use DispId 169, and get_FieldVal and set_FieldVal use
		/// 239. These are three separate members of the component, not aliases of Field.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(169)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		object get_FieldValue([MarshalAs(UnmanagedType.Struct)] object Index);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(169)]
		[SpecialName]
		[PreserveSig]
		void set_FieldValue([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.Struct)] object p1);

		/// <summary>
		/// get_FieldOffset, get_FieldSize, get_FieldType, get_FieldAttributes, get_FieldBtrieveType
		/// and get_FieldOrdinalPosition are read-only: none has a matching setter. Each takes the
		/// same object Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(170)]
		[SpecialName]
		int get_FieldOffset([MarshalAs(UnmanagedType.Struct)] object Index);

		[PreserveSig]
		[DispId(171)]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		int get_FieldSize([MarshalAs(UnmanagedType.Struct)] object Index);

		[PreserveSig]
		[SpecialName]
		[DispId(172)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FieldType([MarshalAs(UnmanagedType.Struct)] object Index);

		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(173)]
		[PreserveSig]
		int get_FieldAttributes([MarshalAs(UnmanagedType.Struct)] object Index);

		[SpecialName]
		[DispId(174)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FieldBtrieveType([MarshalAs(UnmanagedType.Struct)] object Index);

		[PreserveSig]
		[SpecialName]
		[DispId(175)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FieldOrdinalPosition([MarshalAs(UnmanagedType.Struct)] object Index);

		/// <summary>
		/// get_FieldName takes an int Index, while most Field members take an object Index.
		/// </summary>
		[SpecialName]
		[DispId(176)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[PreserveSig]
		string get_FieldName(int Index);

		[DispId(177)]
		[PreserveSig]
		[SpecialName]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		string get_TableName(int Index);

		/// <summary>
		/// get_FormatField and set_FormatField share DispId 178 and are keyed by two strings. The
		/// setter's third string p2 is the value being put.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(178)]
		[PreserveSig]
		string get_FormatField([MarshalAs(UnmanagedType.BStr)] string FieldName, [MarshalAs(UnmanagedType.BStr)] string FormatMask);

		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(178)]
		void set_FormatField([MarshalAs(UnmanagedType.BStr)] string FieldName, [MarshalAs(UnmanagedType.BStr)] string FormatMask, [MarshalAs(UnmanagedType.BStr)] string p2);

		/// <summary>
		/// The index and segment getters take short positions. Each segment getter takes the index
		/// position first and the segment position second.
		/// </summary>
		[DispId(179)]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		int get_IndexOffset(short Index);

		[PreserveSig]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(180)]
		int get_IndexSize(short Index);

		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(181)]
		short get_SegmentCountOnIndex(short Index);

		[SpecialName]
		[PreserveSig]
		[DispId(182)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		int get_SegmentOffset(short Index, short Segment);

		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(183)]
		int get_SegmentSize(short Index, short Segment);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(184)]
		[SpecialName]
		short get_SegmentAttributes(short Index, short Segment);

		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[SpecialName]
		[DispId(185)]
		string get_SegmentName(short Index, short Segment);

		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(186)]
		int get_SegmentFileCount(short Index, short Segment);

		/// <summary>
		/// -550 is the standard DISPID_REFRESH, so containers that call the stock Refresh method
		/// reach this member.
		/// </summary>
		[DispId(-550)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Refresh();

		/// <summary>
		/// Parm1 through Parm6 are not optional, so each must be supplied. Passing null sends an
		/// empty VARIANT (VT_EMPTY). The setter at the same DispId 188 adds p7 as the value being
		/// put.
		/// </summary>
		[DispId(188)]
		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object get_BtrvProperty([MarshalAs(UnmanagedType.BStr)] string PropertyName, [MarshalAs(UnmanagedType.Struct)] object Parm1, [MarshalAs(UnmanagedType.Struct)] object Parm2, [MarshalAs(UnmanagedType.Struct)] object Parm3, [MarshalAs(UnmanagedType.Struct)] object Parm4, [MarshalAs(UnmanagedType.Struct)] object Parm5, [MarshalAs(UnmanagedType.Struct)] object Parm6);

		[SpecialName]
		[DispId(188)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void set_BtrvProperty([MarshalAs(UnmanagedType.BStr)] string PropertyName, [MarshalAs(UnmanagedType.Struct)] object Parm1, [MarshalAs(UnmanagedType.Struct)] object Parm2, [MarshalAs(UnmanagedType.Struct)] object Parm3, [MarshalAs(UnmanagedType.Struct)] object Parm4, [MarshalAs(UnmanagedType.Struct)] object Parm5, [MarshalAs(UnmanagedType.Struct)] object Parm6, [MarshalAs(UnmanagedType.Struct)] object p7);

		/// <summary>
		/// get_FieldDecimal returns a short and get_FieldFlags an int. Both take the same object
		/// Index as the other Field getters.
		/// </summary>
		[DispId(189)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		short get_FieldDecimal([MarshalAs(UnmanagedType.Struct)] object Index);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(190)]
		[SpecialName]
		[PreserveSig]
		int get_FieldFlags([MarshalAs(UnmanagedType.Struct)] object Index);

		/// <summary>
		/// The index name comes back as a BSTR converted to a string, addressed by a short index
		/// like the other index getters.
		/// </summary>
		[PreserveSig]
		[SpecialName]
		[DispId(191)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_IndexName(short Index);

		/// <summary>
		/// get_FieldMask and set_FieldMask share DispId 192, and set_FieldMask takes the mask as
		/// the string p1.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[PreserveSig]
		[DispId(192)]
		[SpecialName]
		string get_FieldMask([MarshalAs(UnmanagedType.Struct)] object Index);

		[PreserveSig]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(192)]
		void set_FieldMask([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.BStr)] string p1);

		/// <summary>
		/// The File index and segment getters (DispIds 196 to 207) are separate members from the
		/// similarly named non-File getters, so each pair can return different values for the same
		/// Index and Segment.
		/// </summary>
		[DispId(196)]
		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		int get_FileIndexOffset(short Index);

		[DispId(197)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[PreserveSig]
		int get_FileIndexSize(short Index);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[PreserveSig]
		[DispId(198)]
		short get_FileSegmentCountOnIndex(short Index);

		[DispId(199)]
		[PreserveSig]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		int get_FileSegmentOffset(short Index, short Segment);

		[DispId(200)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[SpecialName]
		int get_FileSegmentSize(short Index, short Segment);

		[SpecialName]
		[PreserveSig]
		[DispId(201)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FileSegmentAttributes(short Index, short Segment);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(202)]
		[SpecialName]
		[PreserveSig]
		short get_SegmentType(short Index, short Segment);

		[PreserveSig]
		[SpecialName]
		[DispId(203)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FileSegmentType(short Index, short Segment);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[PreserveSig]
		[DispId(204)]
		short get_FileSegmentNull(short Index, short Segment);

		[DispId(205)]
		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FileSegmentAssignedKey(short Index, short Segment);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[PreserveSig]
		[DispId(206)]
		short get_FileSegmentAcsNumber(short Index, short Segment);

		[PreserveSig]
		[SpecialName]
		[DispId(207)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FileSegmentReserved(short Index, short Segment);

		/// <summary>
		/// AddNewIndexDef takes the string and int arguments of AddIndexDef without its Segment,
		/// plus KeyFlags, NullValue, AssignedKeyNum, ACSNum and Reserved as shorts.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(208)]
		short AddNewIndexDef([MarshalAs(UnmanagedType.BStr)] string FieldName, [MarshalAs(UnmanagedType.BStr)] string IndexName, int Index, int Flags, short KeyFlags, short NullValue, short AssignedKeyNum, short ACSNum, short Reserved);

		/// <summary>
		/// get_FileACSignature, get_FileACName, get_FileACSequence, get_FileACCountryCode and
		/// get_FileACCodePage are all addressed by the same short ACSNumber. get_FileACSequence
		/// returns a VARIANT, not a string.
		/// </summary>
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(210)]
		[PreserveSig]
		short get_FileACSignature(short ACSNumber);

		[DispId(211)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[SpecialName]
		string get_FileACName(short ACSNumber);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(212)]
		[SpecialName]
		[PreserveSig]
		object get_FileACSequence(short ACSNumber);

		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(213)]
		[SpecialName]
		short get_FileACCountryCode(short ACSNumber);

		[DispId(214)]
		[PreserveSig]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short get_FileACCodePage(short ACSNumber);

		/// <summary>
		/// DictionaryPath, TableName and OwnerName travel as three BSTRs, and a null string is sent
		/// as a null BSTR.
		/// </summary>
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(216)]
		short OpenTableDefs([MarshalAs(UnmanagedType.BStr)] string DictionaryPath, [MarshalAs(UnmanagedType.BStr)] string TableName, [MarshalAs(UnmanagedType.BStr)] string OwnerName);

		[DispId(218)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		short SetClipboardData();

		/// <summary>
		/// ExportData and ImportData each take a short Flag. SetClipboardData takes none, so
		/// whatever data it uses is already held by the object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(220)]
		[PreserveSig]
		short ExportData(short Flag);

		[PreserveSig]
		[DispId(221)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short ImportData(short Flag);

		/// <summary>
		/// get_InterchangeHeaders and set_InterchangeHeaders share DispId 231. The getter yields a
		/// bool, but the setter takes an int p0. A value read must be converted explicitly before
		/// it is written back, since C# has no implicit bool-to-int conversion.
		/// InterchangeRecordEvent at DispId 232 has the same pairing.
		/// </summary>
		[SpecialName]
		[DispId(231)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		bool get_InterchangeHeaders();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[SpecialName]
		[DispId(231)]
		void set_InterchangeHeaders(int p0);

		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(232)]
		bool get_InterchangeRecordEvent();

		[DispId(232)]
		[PreserveSig]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void set_InterchangeRecordEvent(int p0);

		/// <summary>
		/// get_TableAttributes returns a short and get_TableLocation a string. Both take the same
		/// int Index as get_TableName.
		/// </summary>
		[SpecialName]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(236)]
		short get_TableAttributes(int Index);

		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[PreserveSig]
		[DispId(237)]
		string get_TableLocation(int Index);

		[SpecialName]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(239)]
		[PreserveSig]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		object get_FieldVal([MarshalAs(UnmanagedType.Struct)] object Index);

		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[PreserveSig]
		[DispId(239)]
		void set_FieldVal([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.Struct)] object p1);

		/// <summary>
		/// get_FieldOleSize has its own DispId (248), separate from get_FieldSize (171), so the two
		/// sizes are reported independently.
		/// </summary>
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(248)]
		[PreserveSig]
		int get_FieldOleSize([MarshalAs(UnmanagedType.Struct)] object Index);

		/// <summary>
		/// Login and Logout each send a single BSTR. Whatever session state they change is kept by
		/// the component.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(252)]
		[PreserveSig]
		short Login([MarshalAs(UnmanagedType.BStr)] string UIR_String);

		[PreserveSig]
		[DispId(253)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		short Logout([MarshalAs(UnmanagedType.BStr)] string UIR_String);

		/// <summary>
		/// -552 is the standard DISPID_ABOUTBOX, the stock method that containers call to show a
		/// control's about dialog.
		/// </summary>
		[PreserveSig]
		[DispId(-552)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AboutBox();
	}
}
