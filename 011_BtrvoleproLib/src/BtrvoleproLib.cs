/*
 * Names the integer codes for record positioning, locking, opening, caching, data interchange,
 * field and key layouts, page sizes and transactions. Each type is an int-based enum with an
 * explicit value on every member, so a cast to int gives exactly the number listed. The attribute
 * and flag enums use powers of two, which combine with bitwise OR without overlapping. None has
 * the Flags attribute, so ToString on a combination that matches no member prints a plain number.
 */
namespace BtrvoleproLib
{
	using System.Runtime.InteropServices.ComTypes;
	
	public enum BTRV_POSITIONING
	{
		btrPositionKey = 0,
		btrPositionPhysical = 1,
	}
	
	public enum BTRV_UNLOCKTYPE
	{
		btrUnLockSingle = 0,
		btrUnlockAllMultiple = 1,
	}
	
	/// <summary>
	/// Zero means no lock. Values 1 and 2 are the single-record pair and 3 and 4 the
	/// multiple-record pair, so the waiting variant is always the odd number.
	/// </summary>
	public enum BTRV_LOCKING
	{
		btrLockNone = 0,
		btrLockSingleWait = 1,
		btrLockSingleNoWait = 2,
		btrLockMultipleWait = 3,
		btrLockMultipleNoWait = 4,
	}
	
	public enum BTRV_CACHETYPE
	{
		btrCacheByRecords = 0,
		btrCacheBySize = 1,
	}
	
	public enum BTRV_RECORSETTYPE
	{
		btrEnhancedTable = 0,
		btrExtendedTable = 1,
		btrTable = 2,
	}
	
	public enum BTRV_CONTMODE
	{
		btrContinuousSet = 0,
		btrContinuousRemove = 1,
		btrContinuousRemoveSel = 2,
	}
	
	public enum BTRV_CREATEFLAG
	{
		btrCreateNotify = 0,
		btrCreateOverwrite = 1,
	}
	
	/// <summary>
	/// Uses the same two numbers as BTRV_CREATEFLAG, 0 for notify and 1 for overwrite, so a cast
	/// between the two enums keeps the meaning.
	/// </summary>
	public enum BTRV_OVERWRITE
	{
		btrWriteNotify = 0,
		btrOverwriteFile = 1,
	}
	
	public enum BTRV_OPENMODES
	{
		btrOpenModeExcl = 0,
		btrOpenModeVerify = 1,
		btrOpenModeRdOnly = 2,
		btrOpenModeAccell = 3,
		btrOpenModeNone = 4,
		btrOpenModeNormal = 5,
		btrBoxedFields = 6,
	}
	
	public enum BTRV_APPEARANCE
	{
		btrAppearFlat = 0,
		btrAppear3D = 1,
	}
	
	public enum BTRV_ENGINE
	{
		btrDefaultEngine = 0,
		btrSingleEngine = 1,
		btrMultiEngine = 2,
	}
	
	public enum BTRV_DDFBIND
	{
		btrDDBindDesignRun = 0,
		btrDDBindDesign = 1,
		btrDDBindUserDef = 2,
		btrDDBindFile = 3,
		btrDDBindUnbound = 4,
	}
	
	/// <summary>
	/// Values start at 6, so default(BTRV_DDFVER), which is what an unassigned field of this type
	/// holds, is 0 and matches no member.
	/// </summary>
	public enum BTRV_DDFVER
	{
		btrDDFVer6 = 6,
		btrDDFVer7 = 7,
	}
	
	public enum BTRV_SECURITY_URI
	{
		btrURI_None = 0,
		btrURI_Individual = 1,
		btrURI_String = 2,
	}
	
	public enum BTRV_URI_ACCESS
	{
		btrURI_File = 0,
		btrURI_DbFile = 1,
	}
	
	public enum BTRV_URI_PROMPT
	{
		btrURI_NoPrompt = 0,
		btrURI_Prompt = 1,
	}
	
	public enum BTRV_APPLICATION
	{
		btrApp_All = 0,
		btrApp_Peachtree = 1,
		btrApp_Lytec = 2,
	}
	
	public enum BTRV_INTERCHANGEOPERATIONS
	{
		btrICO_Overwrite = 0,
		btrICO_Append = 1,
	}
	
	public enum BTRV_INTERCHANGEABORT
	{
		btrICA_Nothing = 0,
		btrICA_RecordExport = 1,
		btrICA_Export = 2,
	}
	
	public enum BTRV_INTERCHANGEAFTEROPERATION
	{
		btrICAO_Nothing = 0,
		btrICAO_Delete = 1,
	}
	
	public enum BTRV_INTERCHANGERANGE
	{
		btrICR_Recordset = 0,
		btrICR_CurrentRecord = 1,
		btrICR_SpecifiedRange = 2,
	}
	
	public enum BTRV_INTERCHANGETRAVERSAL
	{
		btrICTR_Forward = 0,
		btrICTR_Backward = 1,
	}
	
	public enum BTRV_INTERCHANGETARGET
	{
		btrICTG_ClipBoard = 0,
		btrICTG_TextFile = 1,
		btrICTG_BtrieveFile = 2,
		btrICTG_Sequential = 3,
	}
	
	public enum BTRV_INTERCHANGETEXTTYPE
	{
		btrICTT_TEXT = 0,
		btrICTT_UNICODE = 1,
	}
	
	public enum BTRV_INTERCHANGETEXTFORMATS
	{
		btrICTF_TabDelimited = 0,
		btrICTF_CommaDelimited = 1,
		btrIF_CSV = 2,
		btrIF_SemiDelimited = 3,
		btrIF_CustomDelimited = 4,
		btrIF_FixedSize = 5,
	}
	
	public enum BTRV_SEQUENTIALOPERATION
	{
		btrICSO_Save = 0,
		btrICSO_Recover = 1,
	}
	
	public enum BTRV_FILEBOUNDFIELDTYPE
	{
		btrFBFT_Segment = 0,
		btrFBFT_Field = 1,
		btrFBFT_OrderedField = 2,
		btrFBFT_OrderedCompleteField = 3,
		btrFBFT_OrderedAllFields = 4,
	}
	
	public enum BTRVBOF_ACTION
	{
		btrBOFActionMoveFirst = 0,
		btrBOFActionBOF = 1,
	}
	
	/// <summary>
	/// Values skip 12 to 14 and 16 to 27, so code must not loop from 0 to the highest value and
	/// expect every number to have a name.
	/// </summary>
	public enum BTRVDATA_ACTIONS
	{
		btrDataActionCancel = 0,
		btrDataActionMoveFirst = 1,
		btrDataActionMovePrevious = 2,
		btrDataActionMoveNext = 3,
		btrDataActionMoveLast = 4,
		btrDataActionAddNew = 5,
		btrDataActionUpdate = 6,
		btrDataActionDelete = 7,
		btrDataActionFind = 8,
		btrDataActionBookmark = 9,
		btrDataActionClose = 10,
		btrDataActionUnload = 11,
		btrDataActionMove = 15,
		btrDataActionScroll = 28,
	}
	
	public enum BTRVEDIT_MODE
	{
		btrEditNone = 0,
		btrEdit = 1,
		btrAddNew = 2,
	}
	
	public enum BTRVEOF_ACTION
	{
		btrEOFActionMoveLast = 0,
		btrEOFActionEOF = 1,
		btrEOFActionAddNew = 2,
	}
	
	/// <summary>
	/// btrFixed is 0, with no bit set, so HasFlag(btrFixed) is true for every value and cannot pick
	/// out fixed fields; for example, btrVariable | btrUnique is 17.
	/// </summary>
	public enum BTRVFIELD_ATTRIBUTES
	{
		btrFixed = 0,
		btrVariable = 1,
		btrAutoincr = 2,
		btrUpdateable = 4,
		btrFDescending = 8,
		btrUnique = 16,
	}
	
	public enum BTRVFILE_FLAGS
	{
		btrVariableLen = 1,
		btrBlankTruncation = 2,
		btrPreallocation = 4,
		btrDataCompression = 8,
		btrKeyOnly = 16,
		btrIndexBalanced = 32,
		btrFreeSpace10 = 64,
		btrFreeSpace20 = 128,
		/// <summary>
		/// 192 is 64 | 128, so the two free-space bits form one two-bit field. Masking a value with
		/// 192 gives 64, 128 or 192, one for each setting.
		/// </summary>
		btrFreeSpace30 = 192,
		btrDuplicatePointers = 256,
		btrKeyNumSpecified = 1024,
		btrVATS = 2048,
	}
	
	public enum BTRVKEY_FLAGS
	{
		btrDuplicate = 1,
		btrModifiable = 2,
		btrBinary = 4,
		btrNull = 8,
		btrSegmented = 16,
		btrAltColSeq = 32,
		btrDescending = 64,
		/// <summary>
		/// btrSupplemental and btrRepeatDupl share 128, just as btrManual and btrNullKey share 512.
		/// The enum cannot tell the names in a pair apart, and ToString may return either one.
		/// </summary>
		btrSupplemental = 128,
		btrRepeatDupl = 128,
		btrExtended = 256,
		btrManual = 512,
		btrNullKey = 512,
		btrCaseInsensitive = 1024,
	}
	
	/// <summary>
	/// Bit 1 marks the encrypted options and bit 0 the read-only ones, so 3 is 2 | 1, encrypted and
	/// read-only.
	/// </summary>
	public enum BTRVOWNER_ENCRYPT
	{
		btrOwnEncryptNone = 0,
		btrOwnEncryptNoneRO = 1,
		btrOwnEncrypt = 2,
		btrOwnEncryptRO = 3,
	}
	
	/// <summary>
	/// Each value is the page size in bytes, a multiple of 512 from 512 to 4096, so (int)btrPS1536
	/// gives 1536 with no lookup.
	/// </summary>
	public enum BTRVPAGE_SIZE
	{
		btrPS0512 = 512,
		btrPS1024 = 1024,
		btrPS1536 = 1536,
		btrPS2048 = 2048,
		btrPS2560 = 2560,
		btrPS3072 = 3072,
		btrPS3584 = 3584,
		btrPS4096 = 4096,
	}
	
	/// <summary>
	/// The values 0, 1 and 2 match System.IO.SeekOrigin's Begin, Current and End, so a direct cast
	/// keeps the same origin.
	/// </summary>
	public enum BTRVSEEK_FLAGS
	{
		btrSeekSet = 0,
		btrSeekCur = 1,
		btrSeekEnd = 2,
	}
	
	/// <summary>
	/// The numbers 23 and 24 are unused. BTRVKEY_TYPES gives the same numbers to the matching
	/// names, such as 25 in both enums, but has no members for 12 or 13.
	/// </summary>
	public enum BTRVDATA_TYPES
	{
		btrString = 0,
		btrInteger = 1,
		btrFloat = 2,
		btrDate = 3,
		btrTime = 4,
		btrDecimal = 5,
		btrMoney = 6,
		btrLogical = 7,
		btrNumeric = 8,
		btrBFloat = 9,
		btrLString = 10,
		btrZString = 11,
		btrNote = 12,
		btrLVar = 13,
		btrUBinary = 14,
		btrAutoinc = 15,
		btrBit = 16,
		btrNumSTS = 17,
		btrNumSA = 18,
		btrCurrency = 19,
		btrTimestamp = 20,
		btrCLOB = 21,
		btrBLOB = 22,
		btrWString = 25,
		btrWZString = 26,
		btrTNull = 255,
	}
	
	public enum BTRVKEY_TYPES
	{
		btrKeyString = 0,
		btrKeyInteger = 1,
		btrKeyFloat = 2,
		btrKeyDate = 3,
		btrKeyTime = 4,
		btrKeyDecimal = 5,
		btrKeyMoney = 6,
		btrKeyLogical = 7,
		btrKeyNumeric = 8,
		btrKeyBFloat = 9,
		btrKeyLString = 10,
		btrKeyZString = 11,
		btrKeyUBinary = 14,
		btrKeyAutoinc = 15,
		btrKeyBit = 16,
		btrKeyNumSTS = 17,
		btrKeyNumSA = 18,
		btrKeyCurrency = 19,
		btrKeyTimestamp = 20,
		btrKeyCLOB = 21,
		btrKeyBLOB = 22,
		btrKeyWString = 25,
		btrKeyWZString = 26,
		btrKeyNull = 255,
	}
	
	public enum BTRV_TRANS
	{
		btrExclusiveTrans = 0,
		btrConcurrentTrans = 1,
	}
}
