/*
 * Assigns a fixed integer to each result the program can report, grouped into numeric ranges: 0
 * for success, 5000000xx for admin failures, 8xxxxxxxx for warnings, and 9xxxxxxxx and above for
 * errors, with some later blocks reusing numbers already taken. Four static predicates classify a
 * code by its range, and getMessage turns a code into display text. getMessage first looks in a
 * static dictionary that AddDefinition fills. Only when the code is absent there does it fall
 * through a switch on literal numbers that reads texts from the Resources class, where a few codes
 * pick a variant by a second situation number. Codes with no case get a generic text with the
 * number appended.
 */
using NordeDor.Common.Properties;
using System;

namespace NordeDor.Common
{
	/// <summary>
	/// Catalogue of numeric result codes, classified by range and turned into user-readable text by
	/// getMessage. The numeric value of each constant is the contract: getMessage switches on
	/// literal numbers, so changing a constant's value without changing its case leaves the old
	/// text mapped to the old number.
	/// </summary>
	public class Errors
	{
		/// <summary>
		/// Zero means success. It sits below every range tested here, so IsWarning,
		/// IsCommunicationError, IsMediaError and IsCustomMessageError all return false for it.
		/// </summary>
		public const int SUCCESS = 0;

		#region Admin Errors (500000001 - 599999999)

		/// <summary>
		/// Admin codes start at 500000001, below the warning range, so IsWarning returns false for
		/// all of them.
		/// </summary>
		public const int ERR_ADM_DELETE_SESSION = 500000001;
		/// <summary>
		/// 500000002 has its own text, as do 500000001-500000003, 500000006-500000010, 500000036
		/// and 500000037. The other admin codes fall to the default text. None of the four range
		/// checks in this class returns true for any admin code.
		/// </summary>
		public const int ERR_ADM_CREATE_USER_FAILED = 500000002;
		public const int ERR_ADM_BULK_USERWKS_EMPTY = 500000003;
		/// <summary>
		/// 500000004 has no case in getMessage, so it is reported as the ERR_DEFAULT text followed
		/// by "500000004".
		/// </summary>
		public const int ERR_ADM_BULK_USERWKS_PARSE_EX = 500000004;
		/// <summary>
		/// 500000005 is not assigned, so that number falls to the default "ERR_DEFAULT + number"
		/// text in getMessage.
		/// </summary>
		public const int ERR_ADM_BULK_USERWKS_DUP_DATA = 500000006;
        /// <summary>
        /// 500000007 and 500000008 each map to their own text. The numbering resumes here from
        /// 500000006, after the unassigned 500000005.
        /// </summary>
        public const int ERR_ADM_BULK_USERWKS_INS_DATA = 500000007;
        public const int ERR_ADM_BULK_USERWKS_UPD_DATA = 500000008;
		/// <summary>
		/// 500000009 and 500000010 have cases in getMessage. They are the last admin codes with a
		/// text before 500000036; the application-block codes that follow have none.
		/// </summary>
		public const int ERR_ADM_USERWKS_INSERT_EXISTS = 500000009;
		public const int ERR_ADM_USERWKS_UPDATE_NOTFOUND = 500000010;
		/// <summary>
		/// None of the application-block codes 500000011-500000016 has a case in getMessage, so
		/// each is shown as the default text plus its own number.
		/// </summary>
		public const int ERR_ADM_APPBLK_INSERT_EXISTS = 500000011;
		public const int ERR_ADM_APPBLK_UPDATE_NOTFOUND = 500000012;
		public const int ERR_ADM_APPBLK_INSERT_EX = 500000013;
		public const int ERR_ADM_APPBLK_UPDATE_EX = 500000014;
		public const int ERR_ADM_APPBLK_DELETE_EX = 500000015;
		public const int ERR_ADM_APPBLK_GETALL_EX = 500000016;
		/// <summary>
		/// The numbers jump from 500000016 to 500000020. 500000017-500000019 are unassigned and
		/// would also get the default text if a caller passed them.
		/// </summary>
		public const int ERR_ADM_MCR_STOP_EX = 500000020;
		public const int ERR_ADM_MCR_GETACTIVE_EX = 500000021;
		public const int ERR_ADM_MCR_GETWKS_EX = 500000022;
		/// <summary>
		/// 500000023-500000032 are unassigned. The three URL whitelist codes, 500000033-500000035,
		/// have no case in getMessage, so each returns the default text with its number.
		/// </summary>
		public const int ERR_ADM_URLWHITELIST_INSERT_EX = 500000033;
		public const int ERR_ADM_URLWHITELIST_UPDATE_EX = 500000034;
		public const int ERR_ADM_URLWHITELIST_DELETE_EX = 500000035;
		/// <summary>
		/// 500000036 and 500000037 are the only admin codes above 500000010 that getMessage
		/// translates, each to a separate text of its own.
		/// </summary>
		public const int ERR_ADM_NO_AUDIO_STATISTICS = 500000036; //Semester does not have audio recordings
		public const int ERR_ADM_NO_SEMESTER_AUDIO_STATISTICS = 500000037; //Semester does not have audio recordings for selected user/class
        /// <summary>
        /// 500000038 is the highest admin code declared. It has no case, so it reads as ERR_DEFAULT
        /// followed by "500000038".
        /// </summary>
        public const int ERR_ADM_MCR_CONVERT_FREEWKS_INS_DATA = 500000038;
		#endregion

		#region Warning Codes(800000000 - 899999999)

		/// <summary>
		/// First warning code. IsWarning uses this constant as its lower bound, so giving it a
		/// different value moves the start of the whole warning range.
		/// </summary>
		public const int WARN_INVALID_NORDEDOR_SERVER = 800000000;
		/// <summary>
		/// 800000000, the first warning just above, has no case in getMessage and returns the
		/// default text. 800000001 instead has two texts and picks one by comparing sitNum with
		/// 1300.
		/// </summary>
		public const int WARN_INVALID_INSTID_OR_SHORTNAME = 800000001;
		/// <summary>
		/// 800000002-800000006 each map to a single text; for these codes sitNum is never
		/// consulted.
		/// </summary>
		public const int WARN_NO_DUSER_RECORD = 800000002;
		public const int WARN_INVALID_PASSWORD = 800000003;
		public const int WARN_DUSER_BLOCKED = 800000004;
		public const int WARN_DUSER_ALLREADYEXISTS = 800000005;
		public const int WARN_NOTEBOOK_EXISTS = 800000006;
		/// <summary>
		/// getMessage(msgNum) passes sitNum 0, which matches neither 1003 nor 1004. A caller that
		/// wants one of the two specific texts for this code must use the two-argument form.
		/// </summary>
		public const int WARN_NOTEBOOK_TOOBIG = 800000007;
		/// <summary>
		/// DK_ERR_INCOMPATIBLE is defined as this constant. A loader result under that name is
		/// therefore a warning for IsWarning and gets the same sitNum-dependent texts as 800000008.
		/// </summary>
		public const int WARN_NOTEBOOK_INCOMPATIBLE = 800000008;
		/// <summary>
		/// Within the switch, this is the only code whose result can be string.Empty. For any other
		/// code, an empty result can come only from a registered definition or from an empty
		/// resource text.
		/// </summary>
		public const int WARN_SPACE_LIMIT_REACHED = 800000009;
		/// <summary>
		/// 800000010-800000012 map to one text each, with no sitNum variants.
		/// </summary>
		public const int WARN_ALREADY_SIGNED_IN = 800000010;
		public const int WARN_OE_DUSER_DISABLED = 800000011;
		public const int WARN_INVALID_DISKLIMIT = 800000012;
		/// <summary>
		/// 800000013 lies in the warning range, so IsWarning returns true for it, but getMessage
		/// produces only the default text with the number.
		/// </summary>
		public const int WARN_MUST_SPECIFY_USERFLAG = 800000013;
		/// <summary>
		/// 800000014-800000017 each have a fixed text, and sitNum plays no part in choosing it.
		/// </summary>
		public const int WARN_DCLASS_MCR_NOT_ALLOWED = 800000014;
		public const int WARN_MCR_DCLASS_RESTRICTED = 800000015;
		public const int WARN_AUTH_TYPE_DISABLES_OE = 800000016;
		public const int WARN_INVALID_INPUT = 800000017;
		/// <summary>
		/// 800000018-800000020 count as warnings for IsWarning but have no case in the switch.
		/// Unless AddDefinition registers a text for them, they appear as the ERR_DEFAULT text plus
		/// the number.
		/// </summary>
		public const int WARN_ATTENDANCE_SIMPLE_EXISTS = 800000018;
		public const int WARN_ATTENDANCE_ADVANCED_EXISTS = 800000019;
		public const int WARN_MCR_IPADDR_NOT_ALLOWED = 800000020;
		/// <summary>
		/// The external person key warnings 800000021-800000024 and the course key warnings
		/// 800000025-800000028 form two parallel groups of four, each code with its own text.
		/// </summary>
		public const int WARN_EXTERNALPERSONKEY_ALLREADYEXISTS = 800000021;
		public const int WARN_EXTERNALPERSONKEY_EMPTY_OR_2_CHARS = 800000022;
		public const int WARN_EXTERNALPERSONKEY_INVALID = 800000023;
		public const int WARN_EXTERNALPERSONKEY_CANT_USE_QUOTES = 800000024;
		/// <summary>
		/// Each course-key warning is the matching person-key warning plus 4. For example,
		/// 800000021 and 800000025 are the two already-exists codes, and 800000024 and 800000028
		/// are the two quote codes.
		/// </summary>
		public const int WARN_EXTERNALCOURSEKEY_ALLREADYEXISTS = 800000025;
		public const int WARN_EXTERNALCOURSEKEY_EMPTY_OR_2_CHARS = 800000026;
		public const int WARN_EXTERNALCOURSEKEY_INVALID = 800000027;
		public const int WARN_EXTERNALCOURSEKEY_CANT_USE_QUOTES = 800000028;

		#region Dwarn: Registered Warnings (50400-51200) formerly a group of 100 warnings

		/// <summary>
		/// The registered warnings sit inside 800000000-899999999, so IsWarning treats them as
		/// warnings like the codes above.
		/// </summary>
		public const int WARN_MC_ALREADY_VOTED = 800001000;
		/// <summary>
		/// 800001001-800001499 are unassigned. The two vote warnings are 500 apart, and each has
		/// its own text in getMessage.
		/// </summary>
		public const int WARN_MCR_MC_ALREADY_VOTED = 800001500;

		#endregion Dwarn: Registered Warnings (50400-51200) formerly a group of 100 warnings

		#endregion Warning Codes

		#region Error Codes (900000000-999999999)

		/// <summary>
		/// Start of the error block. It is outside the warning range because IsWarning stops at
		/// 899999999.
		/// </summary>
		public const int ERR_UNKNOWN = 900000000;
		/// <summary>
		/// No code from 900000001 through 900000099 has a case in getMessage except 900000004 and
		/// 900000011. All the others return the default text followed by their number.
		/// </summary>
		public const int ERR_READ_REG = 900000001;
		public const int ERR_NOTXMLINCODE = 900000002;
		public const int ERR_NOTAPOST = 900000003;
		/// <summary>
		/// One of the two codes outside the web block that IsCommunicationError also counts as a
		/// communication error. getMessage appends this constant in parentheses to its text.
		/// </summary>
		public const int ERR_DATACOM = 900000004;
		/// <summary>
		/// IsCommunicationError checks this value by equality as well, so it counts as a
		/// communication error even though it is far from the web range.
		/// </summary>
		public const int ERR_NOREAD_NORDEDOR = 900000005;
		/// <summary>
		/// Unlike ERR_NOREAD_NORDEDOR just above it, this code and the other read failures below
		/// are not matched by IsCommunicationError, which accepts only two exact values outside the
		/// web block.
		/// </summary>
		public const int ERR_NOREAD_REQUEST = 900000006;
		public const int ERR_INVALID_REQUEST = 900000007;
		public const int ERR_PROCESS_SERVER = 900000008;
		public const int ERR_NOREAD_SERVER = 900000009;
		public const int ERR_NOREAD_TRANSACTION = 900000010;
		/// <summary>
		/// getMessage appends this number in parentheses to the unknown-transaction text.
		/// </summary>
		public const int ERR_UNKNOWN_TRANSACTION = 900000011;
		/// <summary>
		/// 900000012 lies neither in the web block nor among the two extra values, so
		/// IsCommunicationError returns false for it.
		/// </summary>
		public const int ERR_NO_DB_CONNECTION = 900000012;
		public const int ERR_PROCESS_SERVER_SIGNON = 900000013;
		public const int ERR_DATA_SERVER_SIGNON = 900000014;
		public const int ERR_HANDLER_IN_STREAM = 900000015;
		public const int ERR_NOREAD_RETCODE = 900000016;
		public const int ERR_NOREAD_DATA = 900000017;
		/// <summary>
		/// From here the codes largely come in pairs on adjacent numbers: a SERVER or DATA_SERVER
		/// code and a PROCESS_SERVER code for one operation, in either order.
		/// </summary>
		public const int ERR_SERVER_GETUSER = 900000018;
		public const int ERR_PROCESS_SERVER_GETUSER = 900000019;
		public const int ERR_PROCESS_SERVER_SIGNOFF = 900000020;
		public const int ERR_DATA_SERVER_SIGNOFF = 900000021;
		public const int ERR_DATASQL_SERVER = 900000022;
		public const int ERR_DATA_SERVER_CHANGEPASSWORD = 900000023;
		public const int ERR_DATA_SERVER_SIGNUPCLASS = 900000024;
		public const int ERR_PROCESS_SERVER_CHANGEPASSWORD = 900000025;
		public const int ERR_PROCESS_SERVER_SIGNUPCLASS = 900000026;
		public const int ERR_SERVER_GETNBLIST = 900000027;
		public const int ERR_PROCESS_SERVER_GETNBLIST = 900000028;
		public const int ERR_PROCESS_SERVER_EXISTNB = 900000029;
		public const int ERR_DATA_SERVER_EXISTNB = 900000030;
		public const int ERR_PROCESS_SERVER_SIGNUPSUER = 900000031;
		public const int ERR_PROCESS_SERVER_GETCLASSLIST = 900000032;
		public const int ERR_SERVER_GETCLASSLIST = 900000033;
		public const int ERR_PROCESS_SERVER_GETCLASSES = 900000034;
		public const int ERR_SERVER_GETCLASSES = 900000035;
		public const int ERR_NOREAD_SESSION = 900000036;
		public const int ERR_DATA_SERVER_SIGNUP = 900000037;
		public const int ERR_PROCESS_SERVER_SAVEIMAGE = 900000038;
		/// <summary>
		/// IMG_SAVE_TO_SERVER_FAIL is defined as this value, so both names report 900000039.
		/// getMessage has no case for that number and returns the default text.
		/// </summary>
		public const int ERR_SERVER_SAVEIMAGE = 900000039;
        public const int ERR_CLIENT_GETIMAGE = 900000040;
        public const int ERR_PROCESS_SERVER_GETIMAGE = 900000041;
        /// <summary>
        /// DK_ERR_FILE_NOT_FOUND and IMG_SERVER_FILE_NOT_FOUND are both defined as this constant.
        /// All three names carry 900000042, which has no case in getMessage.
        /// </summary>
        public const int ERR_NO_IMAGE = 900000042;
		public const int ERR_SERVER_DATA_GETIMAGE = 900000043;
		public const int ERR_INVALID_SESSION_COMMAND = 900000044;
		public const int ERR_PROCESS_SERVER_SESSTART = 900000045;
		public const int ERR_DATA_SERVER_SESSTART = 900000046;
		public const int ERR_PROCESS_SERVER_SESJOIN = 900000047;
		public const int ERR_DATA_SERVER_SESJOIN = 900000048;
		public const int ERR_PROCESS_SERVER_SESDETACH = 900000049;
		public const int ERR_DATA_SERVER_SESDETACH = 900000050;
		public const int ERR_PROCESS_SERVER_SESEND = 900000051;
		public const int ERR_DATA_SERVER_SESEND = 900000052;
		public const int ERR_PROCESS_SESSION = 900000053;
		public const int ERR_DATA_SESSION_ADDOBJS = 900000054;
		public const int ERR_DATA_SESSION_CHKMID = 900000055;
		public const int ERR_DATA_SESSION_GETDATA = 900000056;
		public const int ERR_NOREAD_MID = 900000057;
		public const int ERR_CMD_SERVER_SETPARTICIPANTCNTL = 900000058;
		public const int ERR_CMD_SERVER_RESETPARTICIPANTCNTL = 900000059;
		public const int ERR_SESSION_MC_CLEAR = 900000060;
		public const int ERR_PROCESS_SERVER_MCCLEAR = 900000061;
		public const int ERR_DATA_SERVER_MCCLEAR = 900000062;
		public const int ERR_PROCESS_SERVER_MCTALLY = 900000063;
		public const int ERR_DATA_SERVER_MCCTALLY = 900000064;
		public const int ERR_PROCESS_SERVER_MCVOTE = 900000065;
		public const int ERR_DATA_SERVER_MCVOTE = 900000066;
		public const int ERR_NOREAD_STS = 900000067;
		public const int ERR_PROCESS_SERVER_DOESIMGEXIST = 900000068;
		public const int ERR_PROCESS_SERVER_SAVEIMGSPECIFIC = 900000069;
		public const int ERR_PROCESS_SERVER_CVACTIVECLASSES = 900000070;
		public const int ERR_SERVER_CVACTIVECLASSES = 900000071;
		public const int ERR_PROCESS_SERVER_CVPREVIOUSCLASSES = 900000072;
		public const int ERR_SERVER_CVPREVIOUSCLASSES = 900000073;
		public const int ERR_PROCESS_SERVER_CVOFFEREDCLASSES = 900000074;
		public const int ERR_SERVER_CVOFFEREDCLASSES = 900000075;
		public const int ERR_PROCESS_SERVER_CVCLASSNOTES = 900000076;
		public const int ERR_SERVER_CVCLASSNOTES = 900000077;
		public const int ERR_PROCESS_SERVER_CVCLASSPARTICIPANTS = 900000078;
		public const int ERR_SERVER_CVCLASSPARTICIPANTS = 900000079;
		public const int ERR_PROCESS_SERVER_CVBLOCKCLASSUSER = 900000080;
		public const int ERR_SERVER_CVBLOCKCLASSUSER = 900000081;
		public const int ERR_SERVER_CV_NB_RENAME = 900000082;
		public const int ERR_PROCESS_SERVER_CV_NB_RENAME = 900000083;
		public const int ERR_SERVER_CV_NB_DELETE = 900000084;
		public const int ERR_PROCESS_SERVER_CV_NB_DELETE = 900000085;
		public const int ERR_SERVER_CV_NB_COPY = 900000086;
		public const int ERR_PROCESS_SERVER_CV_NB_COPY = 900000087;
		public const int ERR_SERVER_SAVEAMNOTEBOOK = 900000088;
		public const int ERR_PROCESS_SERVER_SAVEAMNOTEBOOK = 900000089;
		public const int ERR_SERVER_GETNOTEBOOK = 900000090;
		public const int ERR_PROCESS_SERVER_GETNOTEBOOK = 900000091;
		public const int ERR_SERVER_SAVENOTEBOOK = 900000092;
		public const int ERR_PROCESS_SERVER_SAVENOTEBOOK = 900000093;
		public const int ERR_SERVER_GETSESSIONUSERLIST = 900000094;
		public const int ERR_PROCESS_SERVER_GETSESSIONUSERLIST = 900000095;
		/// <summary>
		/// DK_ERR_NBFILE_EMPTY is defined as this value, 900000096, which getMessage does not
		/// translate.
		/// </summary>
		public const int ERR_NOREAD_NOTEBOOKDATA = 900000096;
		public const int ERR_NOREAD_IMAGELIST = 900000097;
		public const int ERR_SERVER_GETDUSERFIELDINFO = 900000098;
		public const int ERR_PROCESS_SERVER_GETDUSERFIELDINFO = 900000099;
		/// <summary>
		/// This constant shares 900000100 with ERR_UPDATE_DUSER. C# rejects two case labels with
		/// the same value in one switch, so getMessage can hold only one text for that number.
		/// </summary>
		public const int ERR_NOREAD_PREFS = 900000100;

		// These messages are for notebook transfer (see EventNoteboookSave, EventNotebookAMGet, 
		//	EventNotebookAMSave, and EventNotebookGet events in the DYServer)
		public const int ERR_SERVER_SAVENOTEBOOK_FIRST = 900000200;
		/// <summary>
		/// The LAST and MIDDLE values are declared in a different order for the two notebook kinds.
		/// For SAVENOTEBOOK, LAST is 201 and MIDDLE is 202; for SAVEAMNOTEBOOK, MIDDLE is 204 and
		/// LAST is 205. Match these by name, not by position.
		/// </summary>
		public const int ERR_SERVER_SAVENOTEBOOK_LAST = 900000201;
		public const int ERR_SERVER_SAVENOTEBOOK_MIDDLE = 900000202;
		public const int ERR_SERVER_SAVEAMNOTEBOOK_FIRST = 900000203;
		public const int ERR_SERVER_SAVEAMNOTEBOOK_MIDDLE = 900000204;
		public const int ERR_SERVER_SAVEAMNOTEBOOK_LAST = 900000205;
		/// <summary>
		/// The _50 pair, 900000206 and 900000207, and the chunk-transfer codes from 900000200 have
		/// no case in getMessage.
		/// </summary>
		public const int ERR_SERVER_SAVEAMNOTEBOOK_50 = 900000206;
		public const int ERR_PROCESS_SERVER_SAVEAMNOTEBOOK_50 = 900000207;

		/// <summary>
		/// 900000208 is the last notebook-transfer code. 900000209-900000299 are unassigned before
		/// the audio block.
		/// </summary>
		public const int ERR_NOTEBOOK_READ_CHUNK_PAST_END = 900000208;
		/// <summary>
		/// Of the audio codes 900000300-900000325, getMessage translates only 900000301, 900000302,
		/// 900000311, 900000316, 900000317, 900000318 and 900000325. 900000300 itself falls to the
		/// default text.
		/// </summary>
		public const int ERR_PROCESS_SERVER_DOES_AUDIO_EXIST = 900000300;
		public const int ERR_NO_AUDIO_FILE = 900000301;
		/// <summary>
		/// 900000302 has its own text. It is unrelated by value to ERR_MCRFILE_NOT_AUTHORIZED
		/// (900000402), which has no case.
		/// </summary>
		public const int ERR_NOT_AUTHORIZED = 900000302;
		public const int ERR_PROCESS_SERVER_GET_AUDIO_NUGGET = 900000303;
		public const int ERR_NUGGET_DOES_NOT_EXIST = 900000304;
		public const int ERR_SERVER_DATA_GETAUDIO = 900000305;
		public const int ERR_PROCESS_SERVER_START_AUDIO_SAVE = 900000306;
		public const int ERR_DAUDIO_DCLASSAUDIO_UPDATE = 900000307;
		public const int ERR_DAUDIO_DCLASSAUDIO_INSERT = 900000308;
		public const int ERR_NO_AUDIO_NUGGET = 900000309;
		public const int ERR_DAUDIO_INSERT = 900000310;
		public const int ERR_DAUDIO_RECORD_NOT_FOUND = 900000311;
		public const int ERR_DAUDIO_MISSING_NUGGET = 900000312;
		public const int ERR_DAUDIO_DUPLICATE_NUGGET = 900000313;
		public const int ERR_DAUDIO_DROPPED_NUGGET = 900000314;
		public const int ERR_DAUDIO_DELETE_CLEANUP_FAILURE = 900000315;
		/// <summary>
		/// The three encoder codes, 900000316-900000318, each have a text of their own.
		/// </summary>
		public const int ERR_DAUDIO_WMENCODER_MISSING = 900000316;
		public const int ERR_DAUDIO_WMENCODER_FAILED = 900000317;
		public const int ERR_DAUDIO_ENCODER_NO_SUPPORTED_INPUT = 900000318;
		public const int ERR_PROCESS_SERVER_DELETE_AUDIO_FILE = 900000319;
		public const int ERR_SERVER_DELETE_AUDIO_FILE = 900000320;
		public const int ERR_SERVER_SAVE_NUGGET = 900000321;
		public const int ERR_PROCESS_SERVER_SAVE_NUGGET = 900000322;
		public const int ERR_SERVER_START_AUDIO_SAVE = 900000323;
		public const int ERR_SERVER_DOES_AUDIO_EXIST = 900000324;
		/// <summary>
		/// 900000325 is the highest audio code, and getMessage translates it.
		/// </summary>
		public const int ERR_AUDIO_ACTION_CANCELED = 900000325;
		/// <summary>
		/// The MCR file codes mirror the audio codes 100 higher. For example,
		/// ERR_DAUDIO_MISSING_NUGGET is 900000312 and ERR_MCRFILE_MISSING_CHUNK is 900000412;
		/// likewise 900000311 and 900000411 are both record-not-found. None of the MCR file codes
		/// has a case in getMessage.
		/// </summary>
		public const int ERR_NO_MCR_FILE = 900000401;
		public const int ERR_MCRFILE_NOT_AUTHORIZED = 900000402;
		/// <summary>
		/// 900000403 is unassigned. 900000404 follows it, and 900000405 and 900000406 are also
		/// skipped.
		/// </summary>
		public const int ERR_CHUNK_DOES_NOT_EXIST = 900000404;
		public const int ERR_MCRFILEGROUP_UPDATE = 900000407;
		public const int ERR_MCRFILEGROUP_INSERT = 900000408;
		public const int ERR_MCRFILE_INSERT = 900000410;
		public const int ERR_MCR_RECORD_NOT_FOUND = 900000411;
		public const int ERR_MCRFILE_MISSING_CHUNK = 900000412;
		public const int ERR_MCRFILE_DUPLICATE_CHUNK = 900000413;
		public const int ERR_MCRFILE_DROPPED_CHUNK = 900000414;
		public const int ERR_MCRFILE_DELETE_CLEANUP_FAILURE = 900000415;
		/// <summary>
		/// 900000416-900000421 are unassigned, as are 900000423 and 900000424 after this code.
		/// </summary>
		public const int ERR_PROCESS_SERVER_SAVE_CHUNK = 900000422;
		public const int ERR_PROCESS_SERVER_GET_FILE_CHUNK = 900000425;
		public const int ERR_PROCESS_SERVER_DATA_GET_FILE_CHUNK = 900000426;
		public const int ERR_PROCESS_SERVER_DELETE_FILE_GROUP = 900000427;
		public const int ERR_MCRFILE_ADDCHUNK_UNAUTHORIZED = 900000428;


		/// <summary>
		/// 900000500, 900000501, 900000502 and 900000504 each map to one text.
		/// </summary>
		public const int ERR_PPT_ASSEMBLIES_NOT_FOUND = 900000500;
		public const int ERR_PPT_APP_INITIALIZATION = 900000501;
		public const int ERR_PPT_SAVE_CANCELLED = 900000502;
		/// <summary>
		/// 900000503 has no case, so unlike its neighbours it shows the ERR_DEFAULT text with the
		/// number.
		/// </summary>
		public const int ERR_PPT_IRM_ERROR = 900000503;
		public const int ERR_PPT_PPTX_SUPPORT_NOT_FOUND = 900000504;

		/// <summary>
		/// This value lies in the 9000x0000 area, away from its neighbours, and getMessage has its
		/// own case for it.
		/// </summary>
		public const int ERR_RETURNBOARDZERO_INVALID = 900090000;

		// These errors are used in the 5.0 Code either internally on the client
		// or are directly passed back to the client via the result codes of messages that
		// originate on the client and are processed on the local or remote server.
		public const int ERR_PROCESS_SERVER_EXISTNBINCLASS = 900010001;
		/// <summary>
		/// In the 9000100xx block, getMessage translates only 900010011, 900010014, 900010018,
		/// 900010032, 900010034, 900010035, 900010058, 900010060, 900010091 and 900010094. Every
		/// other code here returns the default text.
		/// </summary>
		public const int ERR_DATA_SERVER_EXISTNBINCLASS = 900010002;
		public const int ERR_PROCESS_SERVER_COMCHECK = 900010003;
		public const int ERR_DATA_REMOTE_ATTACH = 900010004;
		public const int ERR_PROCESS_SERVER_REMOTE_ATTACH = 900010005;
		public const int ERR_CLIENT_READ_XML = 900010006;
		public const int ERR_PROCESS_SERVER_REMOTE_AUTH = 900010007;
		public const int ERR_DATA_SERVER_REMOTE_AUTH = 900010008;
		public const int ERR_PROCESS_SERVER_REMOTE_VERIFYADD = 900010009;
		public const int ERR_DATA_SERVER_REMOTE_VERIFYADD = 900010010;
		public const int ERR_TCP_CLIENT_CONNECT = 900010011;
		/// <summary>
		/// 900010012 and 900010013, like 900010011, lie outside the range IsCommunicationError
		/// tests. Unlike 900010011, they have no case in getMessage.
		/// </summary>
		public const int ERR_TCP_CLIENT_SEND = 900010012;
		public const int ERR_TCP_CLIENT_RECEIVE = 900010013;
		/// <summary>
		/// 900010014 has its own text.
		/// </summary>
		public const int ERR_XML_READ = 900010014;
		public const int ERR_DATA_SERVER_COMCHECK = 900010015;
		public const int ERR_PROCESS_SERVER_GETSESSIONUSERS = 900010016;
		public const int ERR_SERVER_GETSESSIONUSERS = 900010017;
		/// <summary>
		/// 900010018 has its own text; ERR_DATA_SERVER_VALIDATELICENSE next to it does not.
		/// </summary>
		public const int ERR_EXPIRED_OR_INVALID_KEY = 900010018;
        public const int ERR_DATA_SERVER_VALIDATELICENSE = 900010019;
        public const int ERR_PROCESS_SERVER_CVGETCLASSAUTO = 900010020;
        public const int ERR_DATA_SERVER_CVGETCLASSAUTO = 900010021;
        /// <summary>
        /// The class add, delete and extend codes pair a PROCESS code with a DATA code on
        /// consecutive numbers, 900010022 to 900010027. None of them has a text.
        /// </summary>
        public const int ERR_PROCESS_SERVER_ADDCLASS = 900010022;
        public const int ERR_DATA_SERVER_ADDCLASS = 900010023;
        public const int ERR_PROCESS_SERVER_DELETECLASS = 900010024;
        public const int ERR_DATA_SERVER_DELETECLASS = 900010025;
        public const int ERR_PROCESS_SERVER_EXTENDCLASS = 900010026;
        public const int ERR_DATA_SERVER_EXTENDCLASS = 900010027;
        public const int ERR_PROCESS_SERVER_DCLASS_INFO = 900010028;
        public const int ERR_SERVER_DCLASS_INFO = 900010029;
        public const int ERR_PROCESS_SERVER_SESSION_DUR = 900010030;
        public const int ERR_DATA_SERVER_SESSION_DUR = 900010031;
        /// <summary>
        /// 900010032 has a text of its own.
        /// </summary>
        public const int ERR_NOT_ENOUGH_DISK_SPACE_TO_SAVE = 900010032;
        /// <summary>
        /// 900010033 is not assigned.
        /// </summary>
        public const int ERR_DUPLICATE_KEY = 900010034;   // used to manage key generation failure
        /// <summary>
        /// 900010035 follows ERR_DUPLICATE_KEY at 900010034, and each maps to its own text.
        /// </summary>
        public const int ERR_NEW_KEY_INVALID = 900010035;   // used to manage key generation failure

		// These Erros are custom for 5.1:
		public const int ERR_DATA_SERVER_REMOTE_ATTACH = 900010036;
		/// <summary>
		/// 900010037 and 900010038 are different numbers from ERR_UPDATE_NODE (900000106) and
		/// ERR_NODE_UPDATE (900000166). None of the four has a case in getMessage.
		/// </summary>
		public const int ERR_PROCESS_UPDATE_NODE = 900010037;
		public const int ERR_DATA_UPDATE_NODE = 900010038;

		/// <summary>
		/// ERR_SERVER_SAVEIMG41 and the two SAVEIMG41 data codes occupy 900010039-900010041.
		/// ERR_DATA_SAVEIMG_PK_VIOLATION is not part of this run.
		/// </summary>
		public const int ERR_SERVER_SAVEIMG41 = 900010039;
		public const int ERR_DATA_SAVEIMG41_FINAL = 900010040;
		public const int ERR_DATA_SAVEIMG41_TEMP = 900010041;
		public const int ERR_SERVER_COPYCLASS = 900010042;
		public const int ERR_DATA_COPYCLASS = 900010043;

		// These errors are used in 5.2:
		public const int ERR_SERVER_ATTENDANCE_GETCURRENT = 900010044;
		public const int ERR_PROCESS_SERVER_ATTENDANCE_GETCURRENT = 900010045;
		public const int ERR_SERVER_ATTENDANCE_INSERT = 900010046;
		public const int ERR_PROCESS_SERVER_ATTENDANCE_INSERT = 900010047;
		public const int ERR_PROCESS_SERVER_ATTENDANCE_START_ADVANCED = 900010048;
		public const int ERR_SERVER_ATTENDANCE_START_ADVANCED = 900010049;
		public const int ERR_PROCESS_SERVER_ATTENDANCE_TICK_ADVANCED = 900010050;
		public const int ERR_SERVER_ATTENDANCE_TICK_ADVANCED = 900010051;
		public const int ERR_PROCESS_SERVER_ATTENDANCE_SET_DETERMINER = 900010052;
		public const int ERR_SERVER_ATTENDANCE_SET_DETERMINER = 900010053;
		public const int ERR_PROCESS_SERVER_ATTENDANCE_GET_DETERMINER = 900010054;
		public const int ERR_SERVER_ATTENDANCE_GET_DETERMINER = 900010055;
		public const int ERR_MESSAGE_NO_ASYNC = 900010056;
		public const int ERR_ASYNC_GETIMAGE = 900010057;
		public const int ERR_SIGNON_V4_TO_V5 = 900010058;
		/// <summary>
		/// 900010059 sits between two translated codes, 900010058 and 900010060, but has no case
		/// itself.
		/// </summary>
		public const int ERR_OE_DCLASS_DISABLED = 900010059;
		public const int ERR_V5_TO_V4_ERROR = 900010060;
		public const int ERR_NO_MACADDR_FREE_WKS = 900010061;

		public const int ERR_MCR_SERVER_GETURLBRULE = 900010062;
		public const int ERR_MCR_DATA_GETURLBRULE = 900010063;
		
		public const int ERR_SERVER_MCRPULL_SETURLB = 900010064;
		public const int ERR_DATA_MCRPULL_SETURLB = 900010065;

        // These errors are used in 5.4:
        public const int ERR_PROCESS_SERVER_GETSAVEDGROUPS = 900010066;
        public const int ERR_SERVER_GETSAVEDGROUPS = 900010067;
        public const int ERR_PROCESS_SERVER_SETGROUPS = 900010068;
        public const int ERR_DATA_SERVER_SETGROUPS = 900010069;

        public const int ERR_PROCESS_SESSIONUSER_GROUPNO = 900010070;
        public const int ERR_CMD_SERVER_RESETGROUPNO = 900010071;
        public const int ERR_CMD_SERVER_SETGROUPNO_UPDATE = 900010072;
        public const int ERR_PROCESS_SERVER_GETCLASSESEX = 900010073;
        public const int ERR_SERVER_GETCLASSESEX = 900010074;

		public const int ERR_PROCESS_SERVER_GETNOTEBOOKTEXT = 900010075;
		public const int ERR_SERVER_GETNOTEBOOKTEXT = 900010076;

		/// <summary>
		/// 900010077 is skipped. This pair starts at 900010078 and puts the SERVER code before the
		/// PROCESS_SERVER one.
		/// </summary>
		public const int ERR_SERVER_ADDCLASS_GETSEMESTERS = 900010078;
		public const int ERR_PROCESS_SERVER_ADDCLASS_GETSEMESTERS = 900010079;

		// These errors are new for 5.1:
		public const int ERR_SERVER_COPYCLASS51 = 900010080;
		public const int ERR_DATA_SERVER_EXTENDCLASS51 = 900010081;

		public const int ERR_PROCESS_SERVER_GETNOTEBOOKTEXT_LIST = 900010082;
		public const int ERR_SERVER_GETNOTEBOOKTEXT_LIST = 900010083;

		public const int ERR_PROCESS_SERVER_GETNOTEBOOK_HAS_TEXT = 900010084;
		public const int ERR_SERVER_GETNOTEBOOK_HAS_TEXT = 900010085;

		// These are 5.4 errors
		public const int ERR_ASYNC_SAVEIMAGE = 900010086;
		public const int ERR_SAVEIMAGE_DNE = 900010087;
		public const int ERR_SAVEIMAGE_EX = 900010088;

		// sign on version error changes for 5.2
		public const int ERR_SIGNON_V50_TO_V52 = 900010089;

		// sign on version error changes for 5.3
		public const int ERR_SIGNON_V51_TO_V53 = 900010090;

		/// <summary>
		/// 900010091 has a text. The neighbouring sign-on version codes 900010089, 900010090 and
		/// 900010092 do not.
		/// </summary>
		public const int ERR_SIGNON_V54_TO_V52 = 900010091;

		// new for 5.4 remove DYDataSrv
		public const int ERR_SIGNON_V52_TO_V54 = 900010092;

		/// <summary>
		/// 900010093 has no case, while its counterpart ERR_SIGNON_V55_TO_V53 at 900010094 has one.
		/// </summary>
		public const int ERR_SIGNON_V53_TO_V55 = 900010093;
		public const int ERR_SIGNON_V55_TO_V53 = 900010094;

		/// <summary>
		/// This value is far outside the 900010xxx sequence around it. Check it against the other
		/// ranges before adding codes near 900012627.
		/// </summary>
		public const int ERR_DATA_SAVEIMG_PK_VIOLATION = 900012627;

		// errors wouldn't fit in the 10000 ascii range used above...
		public const int ERR_MYDYKNOW_NB_SHARE = 900010100;
		/// <summary>
		/// 900010101 and 900010102 follow ERR_MYDYKNOW_NB_SHARE. 900010095-900010099 are
		/// unassigned.
		/// </summary>
		public const int ERR_SERVER_NB_SHARE_MOD = 900010101;
		public const int ERR_PROCESS_SERVER_ADDCLASS_ILLEGALCHARS = 900010102;

		// -----------------------------------------------------------------------------
		// Errors for 6.0 Start here.  Alert Service Stuff

		public const int ERR_LAU_LISTENING = 900040001;
		/// <summary>
		/// The 9000400xx alert codes have no case in getMessage and lie in no range that the four
		/// predicates test.
		/// </summary>
		public const int ERR_PROCESS_LAU_STARTDYKNOW = 900040002;
		public const int ERR_READ_LAU_STARTDYKNOW = 900040003;

		// The following Server errors are ERR_ERROR+TransactionID
		public const int ERR_WINDYLA_DYKNOWPRESENT = 900040004;
		/// <summary>
		/// These connect, send and receive failures are not communication errors for
		/// IsCommunicationError, which tests only the web block and two other exact values.
		/// </summary>
		public const int ERR_LAU_WINDYLA_CONNECT = 900040005;
		public const int ERR_LAU_WINDYLA_SEND = 900040006;
		public const int ERR_LAU_WINDYLA_RECEIVE = 900040007;
		/// <summary>
		/// Despite the similar name, this is not ERR_NOREAD_NORDEDOR, so IsCommunicationError
		/// returns false for 900040008.
		/// </summary>
		public const int ERR_LAU_READ_NORDEDOR = 900040008;
		public const int ERR_LAU_READ_RETCODE = 900040009;
		/// <summary>
		/// 900040010-900040015 reuse the names of ERR_UNKNOWN_TRANSACTION down to
		/// ERR_NOREAD_NORDEDOR under this prefix, in reverse numeric order and without
		/// ERR_PROCESS_SERVER.
		/// </summary>
		public const int ERR_WINDYLA_UNKNOWN_TRANSACTION = 900040010;
		public const int ERR_WINDYLA_NOREAD_TRANSACTION = 900040011;
		public const int ERR_WINDYLA_NOREAD_SERVER = 900040012;
		public const int ERR_WINDYLA_INVALID_REQUEST = 900040013;
		public const int ERR_WINDYLA_NOREAD_REQUEST = 900040014;
		/// <summary>
		/// 900040015 is not equal to ERR_NOREAD_NORDEDOR, so it gets neither a communication
		/// classification nor a text.
		/// </summary>
		public const int ERR_WINDYLA_NOREAD_NORDEDOR = 900040015;

		public const int ERR_LAU_READ_RETCODE_PGLU = 900040016;
		public const int ERR_LAU_READ_NORDEDOR_PGLU = 900040017;
		public const int ERR_LAU_READ_USERNAME_PGLU = 900040018;
		public const int ERR_READ_LAU_BOARDPREP = 900040019;

		public const int ERR_WINDYLA_NORDEDOR_RUNNING = 900040020;

		// Client errors for NordeDorCrypto.dll
		public const int ERR_DYKNOWCRYPTO_ENCRYPT_FAILED = 900050000;
		/// <summary>
		/// These client crypto codes, 900050000 and 900050001, are distinct from the ERR_CRYPT
		/// codes at 9000080xx. Neither set has a text in getMessage.
		/// </summary>
		public const int ERR_DYKNOWCRYPTO_DECRYPT_FAILED = 900050001;

		#endregion Error Codes (900000001 - 909999999)

		#region Figure Out Which Group Fine Error Codes (909800000-999999999)

		/// <summary>
		/// These codes share 900000100-900000199 with the main error sequence. For example,
		/// ERR_UPDATE_DUSER and ERR_NOREAD_PREFS both equal 900000100, and getMessage returns the
		/// UPDATE_DUSER text for that number.
		/// </summary>
		public const int ERR_UPDATE_DUSER = 900000100;
		/// <summary>
		/// 900000101-900000104 have their own texts; 900000105 and 900000106 do not.
		/// </summary>
		public const int ERR_INSERT_NODE = 900000101;
		public const int ERR_NO_NODE = 900000102;
		public const int ERR_NO_DUSER = 900000103;
		public const int ERR_INVALID_OLD_ZFIELD = 900000104;
		public const int ERR_GENERAL_SQL = 900000105;
		public const int ERR_UPDATE_NODE = 900000106;
		/// <summary>
		/// Equals 900000107, and getMessage maps it to the ERR_NO_NOTEBOOK51 text, not a text named
		/// after this constant.
		/// </summary>
		public const int ERR_NO_NOTEBOOK = 900000107;
		/// <summary>
		/// 900000108 has no case, while the session codes 900000109 and 900000110 that follow it
		/// do.
		/// </summary>
		public const int ERR_IMAGE_LOAD = 900000108;
		public const int ERR_SESSION_ALREADY_STARTED = 900000109;
		public const int ERR_SESSION_NOT_STARTED = 900000110;
		/// <summary>
		/// 900000111-900000114 fall to the default text; 900000115 is the next code with a case.
		/// </summary>
		public const int ERR_SESSION_NOT_ALLOWED = 900000111;
		public const int ERR_SESSION_THREAD_CREATE = 900000112;
		public const int ERR_NO_TRANSMIT_NOT_STARTED = 900000113;
		public const int ERR_SESSION_THREAD_DESTROY = 900000114;
		public const int ERR_HIGHER_AUTHORITY_REQUIRED = 900000115;
		public const int ERR_CANNOT_CHANGE_OWN_ROLEID = 900000116;
		public const int ERR_MISSING_REQURIED_FIELD = 900000117;
		/// <summary>
		/// 900000118 has a text. 900000116, 900000117 and 900000119-900000123 do not.
		/// </summary>
		public const int ERR_DELETE_NODE = 900000118;
		public const int ERR_NOTEBOOK_INSERT_FIRST = 900000119;
		public const int ERR_NO_CLASS = 900000120;
		public const int ERR_INVALID_REMOTE_USER = 900000121;
		public const int ERR_WACKY_GETUSERSCALL = 900000122;
		public const int ERR_ERROR_INSERT_DUSER = 900000123;
		/// <summary>
		/// 900000124 has a text, as does 900000128 further down.
		/// </summary>
		public const int ERR_TOO_MANY_DCLASSUSER_RECS = 900000124;
		public const int ERR_UPDATE_ACTIVE_SEMESTER = 900000125;
		public const int ERR_SESSION_NOT_FOUND = 900000126;
		public const int ERR_REMOTE_ATTACH_INST_READ = 900000127;
		public const int ERR_NO_INSTRUCTOR_DUSER = 900000128;
		/// <summary>
		/// 900000129 is unassigned, and the numbering resumes at 900000130.
		/// </summary>
		public const int ERR_INVALID_MONITORTYPE = 900000130;
		public const int ERR_INSERT_FREE_WKS = 900000131;
		public const int ERR_UPDATE_DLAB_WKS = 900000132;
		public const int ERR_DELETE_FREE_WKS = 900000133;
		public const int ERR_UPDATE_FREE_WKS = 900000134;
		/// <summary>
		/// 900000135 is the only code from 900000130 to 900000144 with a case in getMessage.
		/// </summary>
		public const int ERR_DLAB_WKS_ALREADYEXISTS = 900000135;
		public const int ERR_INSERT_MCR = 900000136;
		public const int ERR_UPDATE_DLAB_MCRID = 900000137;
		public const int ERR_CLEAR_DLAB_WKS_MCRID = 900000138;
		public const int ERR_DM_MCR_DOESNT_EXIST = 900000139;
		public const int ERR_DM_MCR_OWNER_MISMATCH = 900000140;
		public const int ERR_DELETE_MCRID = 900000141;
		public const int ERR_CLEAR_FREE_WKS_MCRIDS = 900000142;
		public const int ERR_CLEAR_DLAB_WKS_MCRID2 = 900000143;
		public const int ERR_CLEAR_DLAB_MCRID = 900000144;
		/// <summary>
		/// 900000145-900000149 are unassigned. 900000150 and 900000151 each have a text.
		/// </summary>
		public const int ERR_MONITOR_SETTINGS_UPDATE = 900000150;
		public const int ERR_MEDIA_SETTINGS_UPDATE = 900000151;
		/// <summary>
		/// 900000152-900000159 are unassigned, and the institution setup codes from 900000160 have
		/// no case.
		/// </summary>
		public const int ERR_NEW_INST_INSERT = 900000160;
		public const int ERR_NEW_INST_DUSER_AUTO_INSERT = 900000161;
		public const int ERR_NEW_INST_DCLASS_AUTO_INSERT = 900000162;
		public const int ERR_NEW_INST_LOCAL_ADMIN_CREATE = 900000163;
		public const int ERR_NEW_INST_NORDEDOR_ADMIN_CREATE = 900000164;
		public const int ERR_READ_BILLING_INFO = 900000165;
		public const int ERR_NODE_UPDATE = 900000166;
		/// <summary>
		/// The four DIMAGE codes, 900000167-900000170, combine final and temp storage with insert
		/// and update. None of them is translated.
		/// </summary>
		public const int ERR_DIMAGE_FINAL_INSERT = 900000167;
		public const int ERR_DIMAGE_FINAL_UPDATE = 900000168;
		public const int ERR_DIMAGE_TEMP_INSERT = 900000169;
		public const int ERR_DIMAGE_TEMP_UPDATE = 900000170;
		public const int ERR_DLAB_WKS_NOT_FOUND = 900000171;
		public const int ERR_DLAB_MCR_MISMATCH = 900000172;
		public const int ERR_MCR_DOESNT_EXIST = 900000173;
		public const int ERR_MCR_ADDOBS = 900000174;
		public const int ERR_DLAB_WKS_HAS_DUPLICATES = 900000175;
		public const int ERR_DLAB_WKS_IS_FACULTY = 900000176;
		/// <summary>
		/// DK_ERR_NOTFOUND is defined as this value, so that name yields 900000177, which
		/// getMessage leaves to the default text.
		/// </summary>
		public const int ERR_DIMAGE_NOT_FOUND = 900000177;
		/// <summary>
		/// getMessage maps both 900000178 (this constant) and 900000179 to the
		/// ERR_DCLASS_EXTEND_RIGHTS text.
		/// </summary>
		public const int ERR_DCLASS_COPY_RIGHTS = 900000178;
		public const int ERR_DCLASS_EXTEND_RIGHTS = 900000179;
		/// <summary>
		/// 900000180-900000182 have texts; the workstation bulk import code 900000183 does not.
		/// </summary>
		public const int ERR_DUSER_BULK_IMPORT = 900000180;
		public const int ERR_DCLASS_BULK_IMPORT = 900000181;
		public const int ERR_DCLASS_USER_BULK_IMPORT = 900000182;
		public const int ERR_WORKSTATION_BULK_IMPORT = 900000183;
		/// <summary>
		/// 900000184-900000189 are unassigned, and the two codes here have no case.
		/// </summary>
		public const int ERR_ANGEL_INVALID_CLASS_INSERT = 900000190;
		public const int ERR_ANGEL_INVALID_CLASS_COPY = 900000191;
		/// <summary>
		/// 900000192 has a text. 900000193 does not, and 900000194 is unassigned.
		/// </summary>
		public const int ERR_AUTHENTICATION_NO_DUSER = 900000192;
		public const int ERR_ATTENDANCE_SECURITY = 900000193;
		/// <summary>
		/// 900000195 has a text; its Blackboard counterpart 900000196 does not.
		/// </summary>
		public const int ERR_DCLASS_NO_COPYEXTEND_SEMBASED = 900000195;
		public const int ERR_DCLASS_NO_COPYEXTEND_BLACKBOARD = 900000196;

		/// <summary>
		/// 900000197 and 900000198 fall to the default text, while 900000199 is translated.
		/// </summary>
		public const int ERR_PROCESS_SERVER_GETNOTEBOOK51 = 900000197;
		public const int ERR_SERVER_GETNOTEBOOK51 = 900000198;
		public const int ERR_NO_NOTEBOOK51 = 900000199;

		/// <summary>
		/// 900000350 has a text; 900000351 does not.
		/// </summary>
		public const int ERR_MCR_CHAT_UPDATE_PERMISSION = 900000350;
		public const int ERR_MCR_FILETRANSFER_UPDATE_PERMISSION = 900000351;
		/// <summary>
		/// 900000352-900000355 each have a text of their own.
		/// </summary>
		public const int ERR_DCLASS_DUPLICATE_EXTERNAL_COURSE_KEY = 900000352;
		public const int ERR_DUSER_DUPLICATE_EXTRENAL_PERSON_KEY = 900000353;
		public const int ERR_DCLASSUSER_EXTERNAL_COURSE_KEY_DUPLICATE = 900000354;
		public const int ERR_DCLASSUSER_EXTERNAL_COURSE_KEY_MISMATCH = 900000355;

		#endregion Figure Out Which Group Fine Error Codes (909800000-999999999)

		#region UNUSED Error Codes (900900000-900999999)

		// These codes were allocated do to the potential messages that might be passed
		// between client and server from TransTablesBin.cs.  Simple Code Regions would
		// not permit translating in Convert_ClMsg_SrMsg and the like.

		public const int ERR_DYKNOWTRAN_CREATE_FAILURE = 900001001;
		/// <summary>
		/// These codes sit at 9000010xx even though the region header names 900900000-900999999.
		/// Range checks should use the values, not the header.
		/// </summary>
		public const int ERR_NORDEDOR_CRYPTO_ERROR = 900001002;
		/// <summary>
		/// Of 900001001-900001026, only 900001005-900001010 have cases. The rest return the default
		/// text.
		/// </summary>
		public const int ERR_NORDEDOR_QUE_CREATE = 900001003;
		public const int ERR_NORDEDOR_IMAGE_ERR = 900001004;
		public const int ERR_NORDEDOR_SAVE_OUT_OF_MEMORY = 900001005;
		public const int ERR_NORDEDOR_SAVE_IO_ERROR = 900001006;
		public const int ERR_NORDEDOR_SAVE_OTHER = 900001007;
		public const int ERR_NORDEDOR_LOAD_OUT_OF_MEMORY = 900001008;
		public const int ERR_NORDEDOR_AUDIOFILE_DOES_NOT_EXIST = 900001009;
		public const int ERR_NORDEDOR_FILE_IS_ZERO_LENGTH = 900001010;
		/// <summary>
		/// The settings codes 900001011-900001026 have no case in getMessage.
		/// </summary>
		public const int ERR_NORDEDOR_SETTINGS_SAVE_FAILED = 900001011;
		public const int ERR_NORDEDOR_SETTINGS_LOAD_FAILED = 900001012;
		public const int ERR_NORDEDOR_SETTINGS_FILE_MISSING = 900001013;
		public const int ERR_NORDEDOR_SETTINGS_WRITE_SECFILES_FAILED = 900001014;
		public const int ERR_NORDEDOR_SETTINGS_WRITE_SECFILES_EX = 900001015;
		public const int ERR_NORDEDOR_SETTINGS_WRITE_SECFILE_EX = 900001016;
		public const int ERR_NORDEDOR_SETTINGS_LOOKUP_SYS32_FAILED = 900001017;
		public const int ERR_NORDEDOR_SETTINGS_LOOKUP_COMAPPDATA_FAILED = 900001018;
		public const int ERR_NORDEDOR_SETTINGS_LOOKUP_WINDIR_FAILED = 900001019;
		public const int ERR_NORDEDOR_SETTINGS_PREP_SECFILE_EX = 900001020;
		public const int ERR_NORDEDOR_SETTINGS_REMOVE_SECFILE_EX = 900001021;
		public const int ERR_NORDEDOR_SETTINGS_REMOVE_SECFILES_FAILED = 900001022;
		public const int ERR_NORDEDOR_SETTINGS_REMOVE_SECFILES_EX = 900001023;
		public const int ERR_NORDEDOR_SETTINGS_SETAC_SECFILE_EX = 900001024;
		public const int ERR_NORDEDOR_SETTINGS_SETDTE_SECFILE_EX = 900001025;
		public const int ERR_NORDEDOR_SETTINGS_SETRDTE_SECFILE_EX = 900001026;

		#endregion UNUSED Error Codes (900900000-900999999)

		#region Web Exceptions

		/// <summary>
		/// Lower bound of IsCommunicationError. Every code from here up to 900001199 counts as a
		/// communication error.
		/// </summary>
		public const int ERR_WEB_CONNECTION_FAILURE = 900001100;
		/// <summary>
		/// NET_SERVERCONNECTION_DIED equals this value. 900001101 counts as a communication error
		/// but has no case, so its text is the default one plus the number.
		/// </summary>
		public const int ERR_WEB_CONNECTION_CLOSED = 900001101;
		public const int ERR_WEB_KEEP_ALIVE_FAILURE = 900001102;
		/// <summary>
		/// 900001103 has no case, while 900001102 and 900001104 on either side of it do.
		/// </summary>
		public const int ERR_WEB_MESSAGE_LENGTH_LIMIT_EXCEEDED = 900001103;
		public const int ERR_WEB_NAME_RESOLUTION_FAILURE = 900001104;
		public const int ERR_WEB_PENDING = 900001105;
		public const int ERR_WEB_PROTOCOL_ERROR = 900001106;
		public const int ERR_WEB_PROXY_NAME_RESOLUTION_FAILURE = 900001107;
		public const int ERR_WEB_RECEIVE_FAILURE = 900001108;
		public const int ERR_WEB_REQUEST_CANCELED = 900001109;
		/// <summary>
		/// 900001110-900001113 have no case in getMessage but still count as communication errors
		/// by range.
		/// </summary>
		public const int ERR_WEB_SECURE_CHANNEL_FAILURE = 900001110;
		public const int ERR_WEB_SEND_FAILURE = 900001111;
		public const int ERR_WEB_SERVER_PROTOCOL_VIOLATION = 900001112;
		/// <summary>
		/// This value lies inside the communication range, so IsCommunicationError returns true for
		/// it despite the SUCCESS in its name.
		/// </summary>
		public const int ERR_WEB_SUCCESS = 900001113;
		public const int ERR_WEB_TIMEOUT = 900001114;
		public const int ERR_WEB_TRUST_FAILURE = 900001115;
		/// <summary>
		/// 900001116-900001118 have no case, though IsCommunicationError accepts them.
		/// </summary>
		public const int ERR_WEB_UNKNOWN_ERROR = 900001116;
		public const int ERR_WEB_SERVER_NAME_EMPTY = 900001117;
		public const int ERR_WEB_SERVER_SQL_TIMEOUT = 900001118;
		/// <summary>
		/// 900001170-900001172 are still below the 900001199 upper bound, so these also count as
		/// communication errors.
		/// </summary>
		public const int ERR_WEB_PROXY_AUTHENTICATION = 900001170;
		public const int ERR_WEB_PROXY_BADGATEWAY = 900001171;
		/// <summary>
		/// 900001172 lies inside the communication range but has no case, unlike the two proxy
		/// codes before it.
		/// </summary>
		public const int ERR_DATACOM_NO_HOST_OR_IP = 900001172;
        
        #endregion Web Exceptions

        #region MB Errors

        /// <summary>
        /// None of the 9000090xx codes lies in the range IsCommunicationError tests, the receiver
        /// connect, send and receive failures included.
        /// </summary>
        public const int ERR_PROCESS_SERVER_GET_DLAB_DISPLAYS = 900009000;
        public const int ERR_MB_HOST_INFO = 900009001;
        /// <summary>
        /// 900009002-900009004 have their own texts.
        /// </summary>
        public const int ERR_MB_RECEIVER_CONNECT = 900009002;
        public const int ERR_MB_RECEIVER_SEND = 900009003;
        public const int ERR_MB_RECEIVER_RECEIVE = 900009004;
        public const int ERR_MB_NORDEDOR_RUNNING = 900009005;
        public const int ERR_MB_UNKNOWN_TRANSACTION = 900009006;
        public const int ERR_MB_NOREAD_TRANSACTION = 900009007;
        public const int ERR_MB_NOREAD_SERVER = 900009008;
        public const int ERR_MB_INVALID_REQUEST = 900009009;
        public const int ERR_MB_NOREAD_REQUEST = 900009010;
        public const int ERR_MB_NOREAD_NORDEDOR = 900009011;
        /// <summary>
        /// 900009012 has a text. 900009013 and 900009014 are unassigned before 900009015.
        /// </summary>
        public const int ERR_MB_DYKNOWPRESENT = 900009012;
        public const int ERR_MB_START_NORDEDOR = 900009015;
        public const int ERR_READ_MB_STARTDYKNOW = 900009016;
        public const int ERR_PROCESS_MB_STARTDYKNOW = 900009017;

        #endregion MB Errors

        #region MCR Errors

        /// <summary>
        /// The MCR block starts at 900006001, before the MB block at 9000090xx in numeric order,
        /// even though it is declared after it.
        /// </summary>
        public const int ERR_MCR_CONTROL_ON_CLIENT = 900006001;
        /// <summary>
        /// Of the MCR codes, getMessage translates only 900006041, 900006055, 900006057-900006060,
        /// 900006062-900006064, 900006066-900006071, 900006091, 900006147-900006149, 900006162,
        /// 900006163 and 900006611.
        /// </summary>
        public const int ERR_MCR_CONTROL_START = 900006002;
        public const int ERR_MCR_CONTROL_STOP = 900006003;
        public const int ERR_SERVER_MCRPULL_START = 900006004;
        public const int ERR_DATA_MCRPULL_START = 900006005;
        public const int ERR_SERVER_MCRPULL_STOP = 900006006;
        public const int ERR_DATA_MCRPULL_STOP = 900006007;
        public const int ERR_MCR_ACTIVE = 900006008;
        public const int ERR_MCR_NOTACTIVE = 900006009;
        public const int ERR_SERVER_MCRPULL_FINDLABWKS = 900006010;
        public const int ERR_DATA_MCRPULL_FINDLABWKS = 900006011;
        public const int ERR_SERVER_MCRPULL_GETUSERWKSID = 900006012;
        public const int ERR_DATA_MCRPULL_GETUSERWKSID = 900006013;
        public const int ERR_DATA_NO_MCR = 900006014;
        public const int ERR_SERVER_MCRPULL_TAKENWKS = 900006015;
        public const int ERR_DATA_MCRPULL_TAKENWKS = 900006016;
        public const int ERR_SERVER_MCRPULL_ACTIVEWKS = 900006017;
        public const int ERR_DATA_MCRPULL_ACTIVEWKS = 900006018;
        /// <summary>
        /// ERR_INVALID_MCRPULL_MONITORTYPE (900006019) is a separate number from
        /// ERR_INVALID_MONITORTYPE (900000130).
        /// </summary>
        public const int ERR_INVALID_MCRPULL_MONITORTYPE = 900006019;
        public const int ERR_SERVER_MCRPULL_CONTROL = 900006020;
        public const int ERR_DATA_MCRPULL_CONTROL_DLAB = 900006021;
        public const int ERR_DATA_MCRPULL_CONTROL_FREE = 900006022;
        public const int ERR_DATA_MCRPULL_CONTROL_USER = 900006023;
        public const int ERR_NOREAD_MCR = 900006024;
        public const int ERR_PROCESS_MCR = 900006025;
        public const int ERR_DATA_MCR_ADDOBJS = 900006026;
        public const int ERR_DATA_MCR_GETDATA = 900006027;
        public const int ERR_MCR_SEND_MSG_NO_MCR = 900006028;
        public const int ERR_MCR_SEND_MSG = 900006029;
        public const int ERR_SERVER_MCRPULL_GETSTATE = 900006030;
        public const int ERR_DATA_MCRPULL_GETSTATE = 900006031;
        public const int ERR_MCR_NO_STATE_REC = 900006032;
        public const int ERR_SERVER_MCRPULL_SETLOCKING = 900006033;
        public const int ERR_DATA_MCRPULL_SETLOCKING = 900006034;
        public const int ERR_SERVER_MCRPULL_SETBLOCKING = 900006035;
        public const int ERR_DATA_MCRPULL_SETBLOCKING = 900006036;
        public const int ERR_SERVER_MCRPULL_ATTACH = 900006037;
        public const int ERR_DATA_MCRPULL_ATTACH = 900006038;
        public const int ERR_SERVER_MCRPULL_DETACH = 900006039;
        public const int ERR_DATA_MCRPULL_DETACH = 900006040;
        /// <summary>
        /// 900006041 has a text of its own.
        /// </summary>
        public const int ERR_MCR_REQUIRES_HIGHER_VERSION = 900006041;
        public const int ERR_EVENT_MCR_PENDING = 900006042;
        public const int ERR_DATA_MCRPULL_PENDING_ALLOW = 900006043;
        public const int ERR_SERVER_MCRPULL_PENDING_ALLOW = 900006044;

        // Error codes prefaced with ERR_SP (meaning stored procedure) are returned
        // back to the calling application from stored procedures.
        public const int ERR_NO_DUSERID_FOR_FREE_WKS = 900006045;
        public const int ERR_SP_NO_FREE_WKS_FOUND = 900006046;
        public const int ERR_SP_INVALID_FREE_WKS_FOUND = 900006047;

        public const int ERR_SERVER_MCRPULL_DLAB_SELECT = 900006048;
        public const int ERR_DATA_MCRPULL_DLAB_SELECT = 900006049;

        public const int ERR_PROCESS_SERVER_GETMCRDCLASSES = 900006050;
        public const int ERR_PROCESS_DATA_GETMCRDCLASSES = 900006051;

        public const int ERR_MCR_TAKEN_WKS_PROCESSING = 900006052;
        public const int ERR_SERVER_MCR_INIT = 900006053;
        public const int ERR_DATA_MCR_INIT = 900006054;
        /// <summary>
        /// 900006055 has a text; the surrounding init codes 900006053 and 900006054 do not.
        /// </summary>
        public const int ERR_MCR_HANDLE_TAKEN_USERS = 900006055;

        public const int ERR_MCR_FATAL_LICENSE_KEY = 900006056;

        //Stuff For 5.1
        public const int ERR_MCR_UPDATE_WKS_EX = 900006057;
        /// <summary>
        /// 900006057-900006060 each map to one text, with no sitNum variants.
        /// </summary>
        public const int ERR_MCR_DO_REFRESH_EX = 900006058;
        public const int ERR_MCR_DO_ATTENTION_EX = 900006059;
        public const int ERR_MCR_DO_APPBLOCK_EX = 900006060;
        /// <summary>
        /// 900006061 has no case, even though it lies between the translated 900006060 and
        /// 900006062.
        /// </summary>
        public const int ERR_MCR_FREE_IP_NOTMATCH = 900006061;
        public const int ERR_MCR_DO_DETAILS_EX = 900006062;
        public const int ERR_MCR_SET_SELECTION_EX = 900006063;
        public const int ERR_MCR_GET_SELECTION_EX = 900006064;
        /// <summary>
        /// 900006065 has no case, while 900006066 gets its text with the number appended.
        /// </summary>
        public const int ERR_MCR_FREE_NOT_ALLOWED = 900006065;
        public const int ERR_MCR_IMGVIEWER_EX = 900006066;
        /// <summary>
        /// The click codes 900006067-900006070 and the start-form code 900006071 each have a text.
        /// </summary>
        public const int ERR_MCR_REFRESH_CLICK_EX = 900006067;
        public const int ERR_MCR_BLOCK_CLICK_EX = 900006068;
        public const int ERR_MCR_ATTN_CLICK_EX = 900006069;
        public const int ERR_MCR_DETAIL_CLICK_EX = 900006070;
        public const int ERR_MCR_START_FORM_EX = 900006071;
        /// <summary>
        /// None of the codes from 900006072 to 900006090 has a case; 900006091 is the next
        /// translated code.
        /// </summary>
        public const int ERR_MCR_GET_HOSTNAME = 900006072;
        public const int ERR_MCR_LAB_TAKEN = 900006073;
        public const int ERR_MCR_SERVER_GETDLABS = 900006074;
        public const int ERR_MCR_DATA_GETDLABS = 900006075;
        public const int ERR_MCR_HOST_INFO = 900006076;
        public const int ERR_MCR_SVC_GETWINUSER = 900006077;
        public const int ERR_MCR_SVC_GET_SCREENSHOT = 900006078;
        public const int ERR_MCR_SVC_SETLOCKS = 900006079;
        public const int ERR_MCR_SVC_PROGRAM_BLOCKING = 900006080;
        public const int ERR_MCR_SVC_GET_THUMB = 900006081;
        public const int ERR_MCR_SVC_GET_DETAIL = 900006082;
        public const int ERR_MCR_DLAB_ONLY_TAKEN = 900006083;
        public const int ERR_MCR_DCLASS_ONLY_TAKEN = 900006084;
        public const int ERR_MCR_BOTH_TAKEN_DIFF_USERS = 900006085;
        public const int ERR_MCR_BOTH_TAKEN_SAME_USER = 900006086;
        public const int ERR_DATA_MCRPULL_TAKEN_ALLOW = 900006087;
        public const int ERR_SERVER_MCRPULL_TAKEN_ALLOW = 900006088;
        public const int ERR_PROCESS_SERVER_GETMCRCOMBINED = 900006089;
        public const int ERR_PROCESS_DATA_GETMCRCOMBINED = 900006090;

        public const int ERR_API_GETWINUSER_EX = 900006091;
        public const int ERR_SERVER_MCRPULL_SETBROWSELOCK = 900006092;
        public const int ERR_DATA_MCRPULL_SETBROWSELOCK = 900006093;
        public const int ERR_MCR_BROWSELOCK_SVCFAIL = 900006094;
        public const int ERR_MCR_BROWSELOCK_SETFAIL = 900006095;
        public const int ERR_MCR_BROWSELOCK_SETEX = 900006096;
        public const int ERR_MCR_BROWSELOCK_CLICK_EX = 900006097;
        public const int ERR_MCR_SET_STATE_EX = 900006098;

        public const int ERR_SERVER_MCRPUSH_SETSVCSTATE = 900006099;
        /// <summary>
        /// The same number also appears in the MCR directory codes, as the next comment notes.
        /// </summary>
        public const int ERR_DATA_MCRPUSH_SETSVCSTATE = 900006100;
        // 900006100 is in use along with the MCR dir
        public const int ERR_TERMSERVICE_NOTFOUND = 900006101;
        public const int ERR_TERMSERVICE_START_EX = 900006102;
        public const int ERR_TERMSERVICE_SET_REG_EX = 900006103;
        public const int ERR_TERMSERVICE_SET_REG_FAILED = 900006104;
        public const int ERR_TERMSERVICE_GET_REG_FAILED = 900006105;

        public const int ERR_SERVER_MCRPULL_FINDSETWKS = 900006106;
        public const int ERR_DATA_MCRPULL_FINDSETWKS = 900006107;

        /// <summary>
        /// Exception resulted when trying to detect the monitor type.
        /// </summary>
        public const int ERR_UNABLE_TO_DETECT_MONTYPE = 900006108;
        /// <summary>
        /// ERR_USER_WKS_HAS_DUPLICATES (900006109) is a different number from
        /// ERR_DLAB_WKS_HAS_DUPLICATES (900000175).
        /// </summary>
        public const int ERR_USER_WKS_HAS_DUPLICATES = 900006109;
        public const int ERR_FREE_WKS_DISABLED_SERVICE = 900006110;

        public const int ERR_SERVER_MCRPULL_GETFREEWKSID = 900006111;
        public const int ERR_DATA_MCRPULL_GETFREEWKSID = 900006112;

        // -- Error Code for user wks being invalid
        public const int ERR_USER_WKS_INVALID_MCR = 900006113;

        // URL Whitelist
        public const int ERR_MCR_DO_URLWHITELIST_EX = 900006114;
        public const int ERR_MCR_URLWHITELIST_CLICK_EX = 900006115;
        public const int ERR_MCR_URLWHITELIST_NOTFOUND = 900006116;
        public const int ERR_MCR_URLWHITELIST_FILE_EX = 900006117;

        // file transfer
        public const int ERR_MCR_DO_FILETRANSFER_EX = 900006118;
        public const int ERR_MCR_FILETRANSFER_CLICK_EX = 900006119;
        public const int ERR_MCR_FILETRANSFER_FILE_EX = 900006120;
        public const int ERR_MCR_FILETRANSFER_BADLOC_EX = 900006121;
        public const int ERR_MCR_FILETRANSFER_GETFILE_EX = 900006122;
        public const int ERR_MCR_DATA_SENDFILE_START = 900006123;

        // -- Remote Control Errors
        public const int ERR_MCR_RCSTARTACK_EX = 900006124;
        public const int ERR_MCR_RCENDACK_EX = 900006125;
        public const int ERR_MCR_RCSTART_EX = 900006126;
        public const int ERR_MCR_RCEND_EX = 900006127;
        public const int ERR_MCR_RCFRAME_EX = 900006128;
        public const int ERR_MCR_RCDISPCHANGE_EX = 900006129;
        public const int ERR_MCR_RCCREATEFRAME_NOMCR = 900006130;
        public const int ERR_MCR_SVC_STARTRC_EX = 900006131;
        public const int ERR_MCR_SVC_STOPRC_EX = 900006132;
        public const int ERR_MCR_SEND_STARTRC_EX = 900006133;
        public const int ERR_MCR_SEND_STOPRC_EX = 900006134;
        // not modifying 900006135 for backwards compat, but we should at some point
        // consolidate MCR errors into methods instead of message numbers
        public const int ERR_MCR_SERVER_SEND_FILE_START_EX = 900006135;
        public const int ERR_MCR_SVC_KEEPALIVE_EX = 900006136;
        public const int ERR_MCR_RCKEEPALIVEACK_EX = 900006137;
        public const int ERR_MCR_RCTIMEOUT_EX = 900006138;
        public const int ERR_MCR_RCRESTARTACK_EX = 900006139;
        public const int ERR_MCR_SVC_RESTARTRC_EX = 900006140;
        public const int ERR_MCR_SVC_RCNTRL_STOP_EX = 900006141;
        public const int ERR_MCR_SVC_RCNTRL_START_EX = 900006142;
        public const int ERR_MCR_SVC_RCNTRL_RESTART_EX = 900006143;

        // -- File Transfer Errors
        public const int ERR_MCR_FILETRANSFER_DIR_ACCESS_CONTROL = 900006144;
        public const int ERR_MCR_FILETRANSFER_FILE_ACCESS_RULE = 900006145;

        public const int ERR_MCR_FILETRANSFER_FILE_EXECUTE = 900006146;


        /// <summary>
        /// In 900006124-900006155, the only remote-control codes that getMessage translates are
        /// these three send-packet codes.
        /// </summary>
        public const int ERR_MCR_RC_SENDPACKET_EX = 900006147;
        public const int ERR_MCR_RC_SENDPACKET_ASYNC_EX = 900006148;
        public const int ERR_MCR_RC_SENDPACKET_ASYNC_CB_EX = 900006149;
        public const int ERR_MCR_RC_ADDINPUT_EX = 900006150;
        public const int ERR_MCR_RC_START_EX = 900006151;
        public const int ERR_MCR_RC_STOP_EX = 900006152;
        public const int ERR_MCR_RC_BEGINRC_EX = 900006153;
        public const int ERR_MCR_RC_SENDRCINPUT_EX = 900006154;
        public const int ERR_MCR_RC_ENDRC_EX = 900006155;


        public const int ERR_MCR_FILETRANSFER_TMP_LOC_DNE = 900006156;
        public const int ERR_MCR_FILETRANSFER_COMMONAPP_LOC_DNE = 900006157;
        public const int ERR_MCR_FILETRANSFER_FILE_ACCESS = 900006158;
        public const int ERR_MCR_FILETRANSFER_CREATE_CUSTOM_LOC = 900006159;
        public const int ERR_MCR_FILETRANSFER_MOVE_FILE = 900006160;
        public const int ERR_MCR_FILETRANSFER_DEL_FILE = 900006161;
        /// <summary>
        /// 900006162 and 900006163 each have their own text; the file transfer codes around them do
        /// not.
        /// </summary>
        public const int ERR_MCR_FILETRANSFER_SEND_FILE_GROUP = 900006162;
        public const int ERR_MCR_FILETRANSFER_SEND_FILE_EX = 900006163;
        public const int ERR_MCR_FILETRANSFER_GET_FILE_FILE_DNE = 900006164;
        public const int ERR_MCR_FILETRANSFER_GET_FILE_EX = 900006165;
        public const int ERR_MCR_FILETRANSFER_SEND_CANCELED = 900006166;

        /// <summary>URL File Transfer Protocols - port invalid</summary>
        public const int ERR_MCR_URLFTLPRTLST_PORT_INVALID = 900006167;
        /// <summary>URL File Transfer Protocols - serializing to file failed</summary>
        public const int ERR_MCR_URLFTLPRTLST_SERIALIZE_FAILED = 900006168;
        /// <summary>URL File Transfer Protocols - deserializing to file failed</summary>
        public const int ERR_MCR_URLFTLPRTLST_DESERIALIZE_FAILED = 900006169;
        /// <summary>URL File Transfer Protocols - file write error</summary>
        public const int ERR_MCR_URLFTLPRTLST_FILEWRITE_EX = 900006170;
        /// <summary>URL File Transfer Protocols - file last modified error</summary>
        public const int ERR_MCR_URLFTLPRTLST_FILE_LASTMODDT_EX = 900006171;
        /// <summary>URL File Transfer Protocols - file does not exist</summary>
        public const int ERR_MCR_URLFTLPRTLST_FILE_DNE = 900006172;
        /// <summary>URL File Transfer Protocols - writing the file failed</summary>
        public const int ERR_MCR_URLFTLPRTLST_WRITEFILE_FAIL = 900006173;
        /// <summary>URL File Transfer Protocols - duplicate URL or port value</summary>
        public const int ERR_MCR_URLFTLPRTLST_ADD_DUPLICATE = 900006174;
        /// <summary>URL File Transfer Protocols - standard error entry</summary>
        public const int ERR_MCR_URLFTLPRTLST_ADD_STANDARD_ERR = 900006175;

        // Chat Poll Errors
        public const int ERR_MCR_SERVER_SETPOLL_EX = 900006176;
        /// <summary>
        /// The poll codes 900006176-900006183 alternate between a SERVER _EX code and a DATA code,
        /// and none of them is translated.
        /// </summary>
        public const int ERR_MCR_DATA_SETPOLL = 900006177;
        public const int ERR_MCR_SERVER_SETPOLLANSWER_EX = 900006178;
        public const int ERR_MCR_DATA_SETPOLLANSWER = 900006179;
        public const int ERR_MCR_SERVER_GETPOLLANSWERS_EX = 900006180;
        public const int ERR_MCR_DATA_GETPOLLANSWERS = 900006181;
        public const int ERR_MCR_SERVER_GETPOLLANSWERS50_EX = 900006182;
        public const int ERR_MCR_DATA_GETPOLLANSWERS50 = 900006183;

        public const int ERR_MCR_SHUTDOWN_EX = 900006184;
        public const int ERR_MCR_SHUTDOWN_SEND_EX = 900006185;
        public const int ERR_MCR_SVC_OPENAPP = 900006186;
        public const int ERR_MCR_SVC_CLOSEAPP = 900006187;
        public const int ERR_MCR_SVC_OPENURL = 900006188;
        public const int ERR_MCR_OPENAPP_SEND_EX = 900006189;
        public const int ERR_MCR_CLOSEAPP_SEND_EX = 900006190;
        public const int ERR_MCR_OPENURL_SEND_EX = 900006191;
        public const int ERR_MCR_OPENURL_INVALID = 900006192;

        public const int ERR_MCR_RC_FILE_TRANSFER = 900006193;
        public const int ERR_MCR_RC_SHUTDOWN_WKS = 900006194;
        public const int ERR_MCR_RC_OPEN_URL = 900006195;
        public const int ERR_MCR_RC_OPEN_APP = 900006196;
        public const int ERR_MCR_RC_CLOSE_APP = 900006197;
        public const int ERR_MCR_RC_CLOSEALL_APPS = 900006198;
        public const int ERR_MCR_DEMO_HANDLECOMMAND = 900006199;
        /// <summary>
        /// 900006200 ends this run. 900006201-900006216 belong to the application manager PREP
        /// codes declared further down.
        /// </summary>
        public const int ERR_MCR_SVC_START_VIRTUALBLOCK = 900006200;

        /// <summary>Demo started sending frames while not demoing</summary>
        public const int ERR_MCR_DEMO_HANDLEFRAME = 900006600;
        /// <summary>
        /// 900006601 is unassigned, and 900006606 and 900006607 are skipped later in this run.
        /// </summary>
        public const int ERR_SERVER_MCRPULL_SETCHAT = 900006602;
        public const int ERR_DATA_MCRPULL_SETCHAT = 900006603;
        public const int ERR_SERVER_MCRPULL_SETFILETRANSFER = 900006604;
        public const int ERR_DATA_MCRPULL_SETFILETRANSFER = 900006605;
        public const int ERR_DATA_MCRPULL_SETFILE_UPLOADPCT = 900006608;

        public const int ERR_DATA_MCRPULL_CONTROL_FREE_NOTACTIVE = 900006609;
        public const int ERR_MCR_FILERECEIVE_INTSVR_SHOW_FORM_EX = 900006610;

        // -- File Access Control --
        public const int ERR_MCR_FILETRANSFER_ACCESS_EX = 900006611;
        public const int ERR_MCR_FILETRANSFER_FILE_OFFLINE = 900006612;
        public const int ERR_MCR_FILETRANSFER_FILE_ENCRYPTED = 900006613;
        public const int ERR_MCR_FILETRANSFER_FILE_NETWORK_NOT_AVAILABLE = 900006614;
        public const int ERR_MCR_FILETRANSFER_FILE_FILE_NOT_EXIST = 900006615;

        // -- Get Expected Workstation --
        public const int ERR_MCR_GETEXPECTEDWKS_PARSE = 900006616;
        public const int ERR_MCR_GETEXPECTEDWKS_EX = 900006617;
        public const int ERR_MCR_UPDATE_EXPECTEDWKS_EX = 900006618;

        /// <summary>
        /// 900006619 and 900006620 sit just below ERR_APPMANAGER_PREP_HANDLEFRAME at 900006621.
        /// </summary>
        public const int ERR_SP_NO_USER_WKS_FOUND = 900006619;
        public const int ERR_SP_NO_LAB_WKS_FOUND = 900006620;

        #endregion MCR Errors

        #region Application Manager Errors

        /// <summary>
        /// The PREP codes jump from 900006216 to 9000066xx, inside the MCR 9000066xx numbers. Check
        /// for collisions there before adding codes.
        /// </summary>
        public const int ERR_APPMANAGER_PREP_SCREENSHOT = 900006201;
        public const int ERR_APPMANAGER_PREP_KILLSRV = 900006202;
        public const int ERR_APPMANAGER_PREP_SETSTATE = 900006203;
        public const int ERR_APPMANAGER_PREP_ATTACH = 900006204;
        public const int ERR_APPMANAGER_PREP_DEMOFRAME = 900006205;
        public const int ERR_APPMANAGER_PREP_RCSTART = 900006206;
        public const int ERR_APPMANAGER_PREP_RCSTOP = 900006207;
        public const int ERR_APPMANAGER_PREP_DEMOSTART = 900006208;
        public const int ERR_APPMANAGER_PREP_DEMOSTOP = 900006209;
        public const int ERR_APPMANAGER_PREP_RCINPUT = 900006210;
        public const int ERR_APPMANAGER_PREP_SHOWMSG = 900006211;
        public const int ERR_APPMANAGER_PREP_SHUTDOWN = 900006212;
        public const int ERR_APPMANAGER_PREP_OPENAPPS = 900006213;
        public const int ERR_APPMANAGER_PREP_CLOSEAPPS = 900006214;
        public const int ERR_APPMANAGER_PREP_OPENURL = 900006215;
        public const int ERR_APPMANAGER_PREP_HANDLEDEMOCOMMAND = 900006216;
        /// <summary>
        /// ERR_APPMANAGER_PREP_HANDLEFRAME is 900006621. 900006622-900006625 are unassigned before
        /// the chat codes at 900006626.
        /// </summary>
        public const int ERR_APPMANAGER_PREP_HANDLEFRAME = 900006621;
        public const int ERR_APPMANAGER_PREP_HANDLECHATSTATE = 900006626;
        public const int ERR_APPMANAGER_PREP_HANDLECHATMESSAGE = 900006627;
        public const int ERR_APPMANAGER_PREP_RPCEXECUTE = 900006628;

        /// <summary>
        /// 900006629 and 900006630 follow the PREP RPC code 900006628. No application manager code
        /// has a case in getMessage.
        /// </summary>
        public const int ERR_APPMANAGER_REMEX_RPCEXECUTE = 900006629;
        public const int ERR_APPMANAGER_EX_RPCEXECUTE = 900006630;

        // These error codes MUST keep the previous application and add 100 to the Client SERVICE Process equivalent
        //      **See ErrMCRRemote*
        // - Remote App
        public const int REMEX_APPMANAGER_SCREENSHOT = 900006301;
        public const int REMEX_APPMANAGER_KILLSRV = 900006302;
        public const int REMEX_APPMANAGER_SETSTATE = 900006303;
        public const int REMEX_APPMANAGER_SETBLOCKING = 900006304;
        public const int REMEX_APPMANAGER_SETLOCKING = 900006305;
        public const int REMEX_APPMANAGER_ATTACH = 900006306;
        public const int REMEX_APPMANAGER_INITDEMO = 900006307;
        public const int REMEX_APPMANAGER_STOPDEMO = 900006308;
        public const int REMEX_APPMANAGER_CREATEFRAME = 900006309;
        public const int REMEX_APPMANAGER_GETSCREENSZ = 900006310;
        public const int REMEX_APPMANAGER_CREATEPROCESS = 900006311;
        public const int REMEX_APPMANAGER_STARTRC = 900006312;
        public const int REMEX_APPMANAGER_STOPRC = 900006313;
        public const int REMEX_APPMANAGER_RCINPUT = 900006314;
        public const int REMEX_APPMANAGER_GETUSRPRFDIR = 900006315;
        public const int REMEX_APPMANAGER_GETUSRENVDIR = 900006316;
        public const int REMEX_APPMANAGER_SHOWMSG = 900006317;
        public const int REMEX_APPMANAGER_SHUTDOWN = 900006318;
        public const int REMEX_APPMANAGER_OPENAPP = 900006319;
        public const int REMEX_APPMANAGER_CLOSEAPP = 900006320;
        public const int REMEX_APPMANAGER_OPENURL = 900006321;
        public const int REMEX_APPMANAGER_OPENAPPS = 900006322;
        public const int REMEX_APPMANAGER_CLOSEAPPS = 900006323;
        public const int REMEX_APPMANAGER_HANDLEDEMOCOMMAND = 900006324;
        public const int REMEX_APPMANAGER_HANDLEFRAME = 900006325;
        public const int REMEX_APPMANAGER_UPLOADSTATUS = 900006326;
        public const int REMEX_APPMANAGER_SHOWFILETRANSFER = 900006327;
        public const int REMEX_APPMANAGER_PROCESSCHATSTATE = 900006328;
        public const int REMEX_APPMANAGER_INVOKEPROCESSCHATSTATE = 900006329;
        public const int REMEX_APPMANAGER_HANDLECHATMESSAGE = 900006330;
        public const int REMEX_APPMANAGER_INVOKEHANDLECHATMESSAGE = 900006331;
        public const int REMEX_APPMANAGER_STARTMODERNAPPBLK = 900006332;
        public const int REMEX_APPMANAGER_PREPMODERNAPPBLK = 900006333;

        // These error codes MUST keep the previous application and add 200 to the Client SERVICE Process equivalent
        //      **See ErrMCRService*
        // - Exceptions from SERVICE
        public const int EX_APPMANAGER_SCREENSHOT = 900006401;
        public const int EX_APPMANAGER_KILLSRV = 900006402;
        public const int EX_APPMANAGER_SETSTATE = 900006403;
        public const int EX_APPMANAGER_ATTACH = 900006404;
        /// <summary>
        /// 900006405 is unassigned, and the EX numbering resumes at 900006406.
        /// </summary>
        public const int EX_APPMANAGER_CREATEFRAME = 900006406;
        public const int EX_APPMANAGER_RCSTOP = 900006407;
        public const int EX_APPMANAGER_RCSTART = 900006408;
        public const int EX_APPMANAGER_GETSCREENSZ = 900006409;
        public const int EX_APPMANAGER_CREATEPROCESS = 900006410;
        public const int EX_APPMANAGER_DEMOSTART = 900006411;
        public const int EX_APPMANAGER_DEMOSTOP = 900006412;
        public const int EX_APPMANAGER_RCINPUT = 900006413;
        public const int EX_APPMANAGER_GETUSRPRFDIR = 900006414;
        public const int EX_APPMANAGER_GETUSRENVDIR = 900006415;
        public const int EX_APPMANAGER_MOVEFILEDIR = 900006416;	// Not Actually Used
        public const int EX_APPMANAGER_SHOWMSG = 900006417;
        public const int EX_APPMANAGER_SHUTDOWN = 900006418;
        public const int EX_APPMANAGER_OPENAPP = 900006419;
        public const int EX_APPMANAGER_CLOSEAPP = 900006420;
        public const int EX_APPMANAGER_OPENURL = 900006421;
        public const int EX_APPMANAGER_OPENAPPS = 900006422;
        public const int EX_APPMANAGER_CLOSEAPPS = 900006423;
        public const int EX_APPMANAGER_HANDLEDEMOCOMMAND = 900006424;
        public const int EX_APPMANAGER_HANDLEFRAME = 900006425;
        public const int EX_APPMANAGER_HANDLECHATSTATE = 900006426;
        public const int EX_APPMANAGER_HANDLECHATMESSAGE = 900006427;
        /// <summary>
        /// This code carries the PREP prefix but sits in the 9000064xx EX block at 900006428, just
        /// before its EX counterpart at 900006429.
        /// </summary>
        public const int ERR_APPMANAGER_PREP_HANDLECHATMESSAGEMULT = 900006428;
        public const int EX_APPMANAGER_HANDLECHATMESSAGEMULT = 900006429;
        public const int EX_APPMANAGER_RPCEXECUTE = 900006430;


        // These error codes MUST keep the previous application and add 300 to the Client SERVICE Process equivalent
        //      **See ErrMCRService*
        // - Errors from Remote to Client Service
        public const int REMERR_APPMANAGER_SETBLOCKING = 900006501;
        public const int REMERR_APPMANAGER_DEMORUNNING = 900006502;
        public const int REMERR_APPMANAGER_DEMONOTRUNNING = 900006503;
        public const int REMERR_APPMANAGER_RC_NOT_STARTED = 900006504;
        public const int REMERR_APPMANAGER_FT_CREATE_CUSTOMDIR = 900006505;
        public const int REMERR_APPMANAGER_FT_BAD_LOCATION = 900006506;
        public const int REMERR_APPMANAGER_FT_DEL_EXISTING_FAILURE = 900006507;
        public const int REMERR_APPMANAGER_SHUTDOWN_PRIV_FAIL = 900006508;
        public const int REMERR_APPMANAGER_SHUTDOWN_FAIL = 900006509;
        public const int REMERR_APPMANAGER_SHUTDOWN_EX = 900006510;
        public const int REMERR_APPMANAGER_OPENAPP_FAILURE = 900006511;
        /// <summary>
        /// Shares 900006511 with REMERR_APPMANAGER_OPENAPP_FAILURE, so the two cannot be told apart
        /// by value.
        /// </summary>
        public const int REMERR_APPMANAGER_OPENAPP_EX = 900006511;
        public const int REMERR_APPMANAGER_CLOSEAPP_FAILURE = 900006512;
        public const int REMERR_APPMANAGER_CLOSEAPP_EX = 900006513;
        public const int REMERR_APPMANAGER_OPENURL_FAILURE = 900006514;
        public const int REMERR_APPMANAGER_OPENURL_EX = 900006515;

        public const int REMERR_APPMANAGER_OPENAPP_FNE = 900006516;
        public const int REMERR_APPMANAGER_LAUNCH_MODERN = 900006517;
        public const int REMERR_APPMANAGER_VIRTUALBLOCK = 900006518;

        #endregion Application Manager Errors		

        #region User Authentication

        /// <summary>
        /// In 900007000-900007004, only 900007003 has a case. 900007000 reports the default text
        /// plus the number.
        /// </summary>
        public const int ERR_AUTH_NO_ENTRY = 900007000;
		public const int ERR_AUTH_INSERT_NEW_USER = 900007001;
		public const int ERR_AUTH_UPDATE_USER = 900007002;
		/// <summary>
		/// Local datasource returned invalid password/username combination.
		/// </summary>
		public const int ERR_AUTH_INVALID_PASSWORD = 900007003;
		public const int ERR_AUTH_AUTHENTICATION_ERR = 900007004;

		#region LDAP

		/// <summary>
		/// Of the LDAP codes 900007100-900007122, getMessage translates only 900007101, 900007103,
		/// 900007114, 900007118 and 900007119.
		/// </summary>
		public const int ERR_AUTH_NO_PASSWORD = 900007100;
		/// <summary>
		/// LDAP server returned invalid user.
		/// </summary>
		public const int ERR_AUTH_NOT_FOUND = 900007101;
		/// <summary>
		/// LDAP server returned invalid authentication.
		/// </summary>
		public const int ERR_AUTH_FAILED = 900007102;
		public const int ERR_AUTH_NOTCONFIGURED = 900007103;
		public const int ERR_AUTH_INVALID_DOMAIN = 900007104;
		public const int ERR_AUTH_INVALID_DOMAINPREFIX = 900007105;
		public const int ERR_INST_GETAUTHTYPE = 900007106;
		public const int ERR_INST_GETLDAPGROUPS = 900007107;
		public const int ERR_AUTH_NO_LDAPGROUPS = 900007108;
		public const int ERR_INST_GETTRUSTDOMAIN = 900007109;
		public const int ERR_AUTH_NO_TRUSTDOMAIN = 900007110;
		public const int ERR_AUTH_RESOLVE_DUSERTYPE = 900007111;
		public const int ERR_AUTH_LDAPAUTHENTICATE_NOT_INIT = 900007112;
		public const int ERR_AUTH_PARSE_UNAME = 900007113;
		public const int ERR_AUTH_LDAP_EXCEPTION = 900007114;
		public const int ERR_AUTH_TYPEXML_EXCEPTION = 900007115;
		public const int ERR_AUTH_FIELDXML_EXCEPTION = 900007116;
		public const int ERR_AUTH_FILTER_TO_TABLE_EXCEPTION = 900007117;
		public const int ERR_AUTH_LDAP_INVALID_UNAME = 900007118;
		public const int ERR_AUTH_LDAP_MALFORMED_FILTER = 900007119;
		public const int ERR_AUTH_LDAP_READFILTER_EX = 900007120;
		public const int ERR_AUTH_LDAP_HASHPWD = 900007121;
		public const int ERR_AUTH_CHECK_OVERRIDE_EX = 900007122;

		#endregion LDAP

		#region DatasetServer Authentication

		/// <summary>
		/// 900007202 and 900007203 have texts. 900007200, 900007201 and 900007204 do not.
		/// </summary>
		public const int ERR_AUTH_DATSRV_INVALID_RETURN = 900007200;
		public const int ERR_AUTH_DATSRV_NO_RETURN_DATA = 900007201;
		public const int ERR_AUTH_DATSRV_NO_USER_DATA = 900007202;
		/// <summary>
		/// Exception on DatasetServer authentication
		/// </summary>
		public const int ERR_AUTH_DATSRV_EXCEPTION = 900007203;
		public const int ERR_AUTH_GET_TRUSTDOMAIN_FAILED = 900007204;

		#endregion DatasetServer Authentication

		#region Dynamic Authentication

		/// <summary>
		/// The 9000073xx and 9000075xx dynamic-authentication codes sit on each side of the
		/// licensing codes at 900007550-900007554.
		/// </summary>
		public const int ERR_TRUST_DOMAIN_EXISTS = 900007300;
		/// <summary>
		/// The trust domain, group map and auth field codes, 900007300-900007307, have no case in
		/// getMessage.
		/// </summary>
		public const int ERR_TRUST_DOMAIN_UPDATE = 900007301;
		public const int ERR_TRUST_DOMAIN_INSERT = 900007302;
		public const int ERR_GROUPMAP_DELETE = 900007303;
		public const int ERR_GROUPMAP_INSERT = 900007304;
		public const int ERR_AUTHFIELD_DELETE = 900007305;
		public const int ERR_AUTHFIELD_INSERT = 900007306;
		public const int ERR_INVALID_TRUST_DOMAIN = 900007307;

		/// <summary>
		/// 900007501 follows 900007307 after an unassigned gap, 900007308-900007500.
		/// </summary>
		public const int ERR_AUTHTYPE_DATA = 900007501;
		public const int ERR_CREATE_AUTH_BASE = 900007502;

		/// <summary>
		/// The ANGEL codes 900007503-900007516 and ERR_AUTH_NORDEDOR_VALIDATION_DATA at 900007517
		/// have no case.
		/// </summary>
		public const int ERR_INVALID_ANGEL_URL = 900007503;
		public const int ERR_ANGEL_INFO_EXCEPT = 900007504;
		public const int ERR_ANGEL_CONNECTION = 900007505;
		public const int ERR_ANGEL_VALIDATION_SERVER = 900007506;
		public const int ERR_ANGEL_VALIDATION_DATA = 900007507;
		public const int ERR_ANGEL_XML_PARSE = 900007508;
		public const int ERR_ANGEL_NO_RESULT = 900007509;
		public const int ERR_ANGEL_USER_ERROR = 900007510;
		public const int ERR_ANGEL_CLASSES_SERVER = 900007511;
		public const int ERR_ANGEL_CLASS_ERROR = 900007512;
		public const int ERR_ANGEL_CLASSES_DATA = 900007513;
		public const int ERR_ANGEL_NAME_SERVER = 900007514;
		public const int ERR_ANGEL_NAME_DATA = 900007515;
		public const int ERR_ANGEL_NAME_ERROR = 900007516;
		public const int ERR_AUTH_NORDEDOR_VALIDATION_DATA = 900007517;

		#endregion Dynamic Authentication

		#endregion User Authentication

		// Licensing Error
		public const int ERR_GET_LICENSE_KEY = 900007550;
		/// <summary>
		/// 900007552 and 900007554 have texts. 900007550, 900007551 and 900007553 do not.
		/// </summary>
		public const int ERR_LICENSE_SESSTART = 900007551;
		public const int ERR_SESSION_TOO_MANY_USERS = 900007552;
		public const int ERR_LICENSE_MCRSTART = 900007553;
		public const int ERR_MCR_TOO_MANY_USERS = 900007554;

		#region Blackboard Authentication

		/// <summary>
		/// The Blackboard codes 900007701-900007707 have the same values as
		/// ERR_DITO_PARM_INSTID_MISSING through ERR_DITO_AUTHENTICATE_USER_FAILED, so a bare number
		/// in that span is ambiguous.
		/// </summary>
		public const int ERR_BLACKBOARD_INFO_EXCEPT = 900007701;
		/// <summary>
		/// None of the Blackboard or matching DITO codes from 900007701 to 900007707 has a case in
		/// getMessage. A shared number therefore gives the same default text whichever name
		/// produced it.
		/// </summary>
		public const int ERR_BLACKBOARD_CLASSES_DATA = 900007702;
		public const int ERR_BLACKBOARD_DUSER_AUTHENTICATE = 900007703;
		public const int ERR_BLACKBOARD_EMPTY_CREDENTIAL = 900007704;
		public const int ERR_BLACKBOARD_EMPTY_URL = 900007705;
		public const int ERR_BLACKBOARD_MISSING_INSTID = 900007706;
		public const int ERR_BLACKBOARD_WEB_SERVICE_PROBLEM = 900007707;

		#endregion Blackboard Authentication

		// Logging Service -900007801-
		public const int ERR_LOGSERVICE_XML_READER_FAILED = 900007800;
		/// <summary>
		/// 900007801 and 900007806 are the logging codes with texts; the others fall to the
		/// default.
		/// </summary>
		public const int ERR_LOGSERVICE_EMAIL_SEND_FAILED = 900007801;
		public const int ERR_LOGSERVICE_FILE_WRITER_FAILED = 900007802;
		/// <summary>
		/// Logging client failed to send message.
		/// </summary>
		public const int ERR_LOGCLIENT_SEND_FAILED = 900007803;
		/// <summary>
		/// Logging client: GetXMLInt failure
		/// </summary>
		public const int ERR_LOGCLIENT_GETXMLINT_FAILED = 900007804;
		/// <summary>
		/// Logging client: GetXMLString failure
		/// </summary>
		public const int ERR_LOGCLIENT_GETXMLSTRING_FAILED = 900007805;
		public const int ERR_LOGCLIENT_SEND_LIMIT_REACHED = 900007806;
		public const int ERR_LOGSERVICE_MESSAGE_XMLREAD_FAIL = 900007807;

		// NordeDorSend -900007901-
		/// <summary>
		/// NordeDorSend: GetXMLInt failure
		/// </summary>
		public const int ERR_DYKNOWSEND_GETXMLINT_FAILED = 900007900;

		// DatasetServer -900008001-;
		public const int ERR_CRYPT_ENCRYPT = 900008000;
		/// <summary>
		/// The DatasetServer crypt codes 900008000-900008003 have no case.
		/// </summary>
		public const int ERR_CRYPT_DECRYPT = 900008001;
		public const int ERR_CRYPT_ENC_EXCEPTION = 900008002;
		public const int ERR_CRYPT_DEC_EXCEPTION = 900008003;

		#region Media Errors (900020000 ... 900020099)

		/// <summary>
		/// Lower bound of IsMediaError. The media range is checked up to 900020042, one past the
		/// last defined media code, 900020041.
		/// </summary>
		public const int ERR_MEDIA_DCLASS_NOT_FOUND = 900020000;
		/// <summary>
		/// 900020000-900020002, 900020004 and 900020011 are the only media codes with texts in
		/// getMessage.
		/// </summary>
		public const int ERR_MEDIA_USER_NOT_FOUND = 900020001;
		public const int ERR_MEDIA_POSSIBLE_CLOSE_FAIL = 900020002;
		public const int ERR_MEDIA_NO_SESSION_AUDIO = 900020003;
		public const int ERR_MEDIA_INT_INST_CONFIG = 900020004;
		/// <summary>
		/// 900020006 is unassigned but still inside IsMediaError's range, as is 900020042, which no
		/// constant uses.
		/// </summary>
		public const int ERR_IMEDIACONTROL_START_EXCEPTION = 900020005;
		public const int ERR_MEDIA_INTAUDIO_INIT_EXCEPTION = 900020007;
		/// <summary>
		/// Exception thrown in pse_SES_mediaStop from DataServer
		/// </summary>
		public const int ERR_SES_MEDIA_STOP_EXCEPTION = 900020008;
		public const int ERR_MEDIA_FLASH_INST_CONFIG = 900020009;
		public const int ERR_MEDIA_USER_NOT_ALLOWED = 900020010;
		public const int ERR_MEDIA_ALREADY_STARTED = 900020011;

		public const int ERR_PROCESS_SERVER_GET_INTHOSTINFO = 900020012;
		public const int ERR_PROCESS_SERVER_GET_INTPARTINFO = 900020013;
		public const int ERR_PROCESS_SERVER_GET_INTINSTCFG = 900020014;
		public const int ERR_PROCESS_DATA_GET_INTINSTCFG = 900020015;
		public const int ERR_PROCESS_SERVER_SES_USEMEDIA = 900020016;
		public const int ERR_PROCESS_DATA_SES_USEMEDIA = 900020017;

		public const int ERR_NOREAD_FLASH = 900020018;
		public const int ERR_PROCESS_FLASH = 900020019;
		public const int ERR_FLASH_PROCESS_VALIDATE = 900020020;
		public const int ERR_FLASH_NO_SESSION = 900020021;
		public const int ERR_FLASH_NO_SES_AUDIO = 900020022;
		public const int ERR_FLASH_INVALID_CLIENT = 900020023;
		public const int ERR_FLASH_MISSING_CONNECT_ARGS = 900020024;
		public const int ERR_FLASH_INVALID_SETTINGS_FILE = 900020025;
		public const int ERR_FLASH_SETTINGS_NOT_FOUND = 900020026;
		public const int ERR_FLASH_MEDIA_INIT_EXCEPTION = 900020027;
		public const int ERR_FLASH_RECEIVER_MISSING = 900020028;
		public const int ERR_FLASH_WRITE_CFG_EX = 900020029;
		public const int ERR_FLASH_START_PROC_EX = 900020030;
		public const int ERR_FLASH_COPY_REC_PROC_EX = 900020031;
		public const int ERR_FLASH_COPY_SEND_PROC_EX = 900020032;

		//Termination codes that are returned by the media layer:
		//      900020033 - Connection limit met (not currently used)
		//      900020034 - Dynamic Authentication 
		//      900020035 - Dynamic Authentication (deprecated?)
		public const int ERR_FLASH_CONN_LIMIT_EXCEDED = 900020033;
		/// <summary>
		/// IsMediaError returns true for 900020033-900020035, as for the rest of the media block,
		/// and getMessage gives them the default text.
		/// </summary>
		public const int ERR_FLASH_UNAUTH_DYSRV = 900020034;
		public const int ERR_FLASH_UNAUTH_SHORTNAME = 900020035;

		public const int ERR_PROCESS_SERVER_GET_FLAINSTCFG = 900020036;
		public const int ERR_PROCESS_DATA_GET_FLAINSTCFG = 900020037;
		public const int ERR_DATA_SERVER_NO_FLASH_INSTCFG = 900020038;
		public const int ERR_PROCESS_SERVER_SES_MEDLTSTART = 900020039;
		public const int ERR_PROCESS_DATA_SES_MEDLTSTART = 900020040;
		public const int ERR_DATA_SERVER_MEDIA_NO_SESSION = 900020041;

		#endregion Media Errors (900020000 ... 900020099)

		#region MyNordeDor Errors (900100000 ... 900100099)

		/// <summary>
		/// ERR_MYDYKNOW_GETTING_CLASS_DETAILS (900100004) is declared after 900100008; the order of
		/// declaration does not follow the numbers.
		/// </summary>
		public const int ERR_MYDYKNOW_EMPTY_NODE_QUERY = 900100000;
		/// <summary>
		/// No MyNordeDor code has a case in getMessage, and none lies in a range that the
		/// predicates test.
		/// </summary>
		public const int ERR_MYDYKNOW_NODE_VIEWSTATE_FAILED = 900100001;
		public const int ERR_MYDYKNOW_HIDDEN_FIELDS_FAILED = 900100002;
		public const int ERR_MYDYKNOW_EMPTY_CLASSID_QUERY = 900100003;
		public const int ERR_MYDYKNOW_EMPTY_CLASSNAME_QUERY = 900100005;
		public const int ERR_MYDYKNOW_EMPTY_CLASSDESC_QUERY = 900100006;
		public const int ERR_MYDYKNOW_EMPTY_ISMOD_QUERY = 900100007;
		public const int ERR_MYDYKNOW_EMPTY_INSESSION_QUERY = 900100008;
		public const int ERR_MYDYKNOW_GETTING_CLASS_DETAILS = 900100004;
		public const int ERR_MYDYKNOW_EMPTY_CLASSNAME_OPENNB = 900100009;
		public const int ERR_MYDYKNOW_EMPTY_CLASSID_OPENNB = 900100010;
		public const int ERR_MYDYKNOW_EMPTY_ISMOD_OPENNB = 900100011;
		public const int ERR_MYDYKNOW_EMPTY_NOTEBOOKID_OPENNB = 900100012;
		public const int ERR_MYDYKNOW_GETTING_PREVIOUS_CLASSES = 900100013;
		public const int ERR_MYDYKNOW_JAVASCRIPT_DISABLED = 900100014;
		public const int ERR_MYDYKNOW_GETTING_OFFERED_CLASSES = 900100015;
		public const int ERR_MYDYKNOW_EMPTY_BLOCKED_QUERY = 900100016;
		public const int ERR_MYDYKNOW_EMPTY_USERTYPD_QUERY = 900100017;
		/// <summary>
		/// 900100019 is unassigned, and the numbering resumes at 900100020.
		/// </summary>
		public const int ERR_MYDYKNOW_EMPTY_CLASSVIEW_QUERY = 900100018;
		public const int ERR_MYDYKNOW_INST_GET_INFO = 900100020;
		public const int ERR_MYDYKNOW_DCLASS_OE_DISABLE_UPDATE = 900100021;
		public const int ERR_MYDYKNOW_GETTING_USERNAME = 900100022;
		public const int ERR_MYDYKNOW_BLOCKCLASSUSER = 900100023;
		public const int ERR_MYDYKNOW_ACTIVECLASSES = 900100024;
		public const int ERR_MYDYKNOW_SESSION_CHECK = 900100025;
		public const int ERR_MYDYKNOW_SESSIONUSER_SELECT = 900100026;

		#endregion MyNordeDor Errors

		#region Institution import

		/// <summary>
		/// 900030000-900030007 and 900030009-900030023 each have a text. 900030008 is unassigned.
		/// </summary>
		public const int ERR_INSTIMPORT_INST_EX = 900030000;
		public const int ERR_INSTIMPORT_INST_VERSION = 900030001;
		public const int ERR_INSTIMPORT_AUTHENTICATION = 900030002;
		public const int ERR_INSTIMPORT_TRUST_DOMAIN = 900030003;
		public const int ERR_INSTIMPORT_DUSERTYPE_GROUP = 900030004;
		public const int ERR_INSTIMPORT_AUTHFIELD_MAP = 900030005;
		public const int ERR_INSTIMPORT_DUSER_AUTO = 900030006;
		public const int ERR_INSTIMPORT_DCLASS_AUTO = 900030007;
		public const int ERR_INSTIMPORT_APPBLKRULE = 900030009;
		public const int ERR_INSTIMPORT_USER_WKS = 900030010;
		public const int ERR_INSTIMPORT_DLAB = 900030011;
		public const int ERR_INSTIMPORT_DLAB_WKS = 900030012;
		public const int ERR_INSTIMPORT_DUSER = 900030013;
		public const int ERR_INSTIMPORT_DCLASS = 900030014;
		public const int ERR_INSTIMPORT_ATTENDANCE = 900030015;
		public const int ERR_INSTIMPORT_ATTENDANCE_DETAIL = 900030016;
		public const int ERR_INSTIMPORT_DCLASSUSER = 900030017;
		public const int ERR_INSTIMPORT_NOTEBOOK = 900030018;
		public const int ERR_INSTIMPORT_NOTEBOOKIMAGE = 900030019;
		public const int ERR_INSTIMPORT_DIMAGE = 900030020;
		public const int ERR_INSTIMPORT_SETUP = 900030021;
		public const int ERR_INSTIMPORT_SEMESTER = 900030022;
		public const int ERR_INSTEXPORT = 900030023;
		/// <summary>
		/// From 900030024 on, the import codes have no case and fall to the default text.
		/// </summary>
		public const int ERR_INSTIMPORT_URLBRULE = 900030024;
		public const int ERR_INSTIMPORT_GRADINGPERIOD = 900030025;
		public const int ERR_INSTIMPORT_DCLASS_AUDIO = 900030026;
		public const int ERR_INSTIMPORT_DAUDIO = 900030027;
		public const int ERR_INSTIMPORT_IMPORT_DCLASSUSER_TYPE_MAP = 900030028;
		public const int ERR_INSTIMPORT_IMPORT_DUSER_TYPE_MAP = 900030029;
		public const int ERR_INSTIMPORT_IMPORT_PARAMETERS = 900030030;
		public const int ERR_INSTIMPORT_IMPORT_COLUMN = 900030031;
		public const int ERR_INSTIMPORT_IMPORT_BATCH = 900030032;
		public const int ERR_INSTIMPORT_IMPORT_BATCH_NAME = 900030033;
		public const int ERR_INSTIMPORT_IMPORT_FILE = 900030034;
		public const int ERR_INSTIMPORT_IMPORT_REJECT = 900030035;

		#endregion Institution import

		#region License Validation

		/// <summary>
		/// The license validation codes 900060000-900060003 have no case.
		/// </summary>
		public const int ERR_VALIDATELICENSE_VERSION_MISSING = 900060000;
		public const int ERR_VALIDATELICENSE_VERSION_BEYOND_LIMIT = 900060001;
		public const int ERR_VALIDATELICENSE_LICENSEKEY_CHECK_FAILED = 900060002;
		public const int ERR_VALIDATELICENSE_SQL_REQUEST_FAILED = 900060003;

		#endregion License Validation

		#region Data Import Tool Online Errors (900007701 ... 900007799)

		/// <summary>
		/// The DITO codes share 900007701-900007707 with the Blackboard codes, and 900007800
		/// follows the logging-service codes directly.
		/// </summary>
		public const int ERR_DITO_PARM_INSTID_MISSING = 900007701;
		public const int ERR_DITO_PARM_COMMAND_MISSING = 900007702;
		public const int ERR_DITO_PARM_USERNAME_MISSING = 900007703;
		public const int ERR_DITO_PARM_PASSWORD_MISSING = 900007704;
		public const int ERR_DITO_PARM_FILENAME_MISSING = 900007705;
		public const int ERR_DITO_VALIDATE_USER_FAILED = 900007706;
		public const int ERR_DITO_AUTHENTICATE_USER_FAILED = 900007707;
		/// <summary>
		/// 900007708 lies past the numbers shared with the Blackboard codes; from here on, the DITO
		/// values are not used by any other constant.
		/// </summary>
		public const int ERR_DITO_NOT_SYSTEM_ADMINISTRATOR = 900007708;
		public const int ERR_DITO_DB_GET_PARAMETERS_FAILED = 900007709;
		public const int ERR_DITO_READING_PARAMETERS_FAILED = 900007710;
		public const int ERR_DITO_DB_GET_BATCH_NAME_ID_FAILED = 900007711;
		public const int ERR_DITO_DB_GET_FILE_ID_FAILED = 900007712;
		public const int ERR_DITO_DB_BATCH_INSERT_STEP1_FAILED = 900007713;
		public const int ERR_DITO_DB_BATCH_INSERT_STEP2_FAILED = 900007714;
		public const int ERR_DITO_DB_SIS_TRANSFER_FAILED = 900007715;
		public const int ERR_DITO_INCOLUMN_MISSING_FOR_OUTCOLUMN = 900007716;
		public const int ERR_DITO_BULK_IMPORT_FILES_FAILED = 900007717;
		public const int ERR_DITO_GET_COLUMN_HEADERS_FAILED = 900007718;
		public const int ERR_DITO_SET_COLUMN_NDX_NO_OUTFILE_FAILED = 900007719;
		public const int ERR_DITO_READ_BULK_IMPORT_USERS_FAILED = 900007720;
		public const int ERR_DITO_READ_BULK_IMPORT_CLASSES_FAILED = 900007721;
		public const int ERR_DITO_READ_BULK_IMPORT_CLASS_USERS_FAILED = 900007722;
		public const int ERR_DITO_REJECT_NOT_ENOUGH_DELIMITERS = 900007723;
		public const int ERR_DITO_REJECT_TOO_MANY_DELIMITERS = 900007724;
		public const int ERR_DITO_REJECT_REASON_UNKNOWN = 900007725;
		public const int ERR_DITO_REJECT_EXTERNAL_COURSE_KEY_NOT_FOUND = 900007726;
		public const int ERR_DITO_REJECT_EXTERNAL_PERSON_KEY_NOT_FOUND = 900007727;
		public const int ERR_DITO_REJECT_USERID_NOT_FOUND = 900007728;
		public const int ERR_DITO_REJECT_USER_ROLE_NOT_FOUND = 900007729;
		public const int ERR_DITO_REJECT_USERID_WITH_SPACES = 900007730;
		public const int ERR_DITO_REJECT_DUP_USERID_FOR_DIFF_EXTERNAL_PERSON_KEYS = 900007731;
		public const int ERR_DITO_REJECT_NEW_EXTERNAL_PERSON_KEY_ALREADY_EXISTS = 900007732;
		public const int ERR_DITO_REJECT_CANT_CHANGE_USERID_AND_EXTERNAL_PERSON_KEY = 900007733;
		public const int ERR_DITO_REJECT_CANT_HAVE_2_EXTERNAL_PERSON_KEYS_FOR_USERID = 900007734;
		public const int ERR_DITO_REJECT_DUP_NEW_EXTERNAL_PERSON_KEYS = 900007735;
		public const int ERR_DITO_REJECT_CANT_HAVE_DUPLICATE_EXTERNAL_PERSON_KEYS_IN_SAME_FEEDFILE = 900007736;
		public const int ERR_DITO_REJECT_CANT_HAVE_DUPLICATE_EXTERNAL_COURSE_KEYS_IN_SAME_FEEDFILE = 900007737;
		public const int ERR_DITO_REJECT_CANT_HAVE_DUPLICATE_EXTERNAL_COURSE_PERSON_KEYS_IN_SAME_FEEDFILE = 900007738;
		public const int ERR_DITO_REJECT_CANT_MATCH_BOTH_EXTERNAL_COURSE_AND_PERSON_KEYS_IN_NORDEDOR_DB = 900007739;
		public const int ERR_DITO_REJECT_DUSER_DUSERID_NOT_FOUND = 900007740;
		public const int ERR_DITO_REJECT_DUP_NEW_EXTERNAL_COURSE_KEYS = 900007741;
		public const int ERR_DITO_REJECT_NEW_EXTERNAL_COURSE_KEY_ALREADY_EXISTS = 900007742;
		public const int ERR_DITO_REJECT_EXT_COURSE_KEY_WITH_NEW_EXT_COURSE_KEY_ALREADY_EXISTS = 900007743;
		public const int ERR_DITO_REJECT_DUP_CLASS_NAME_FOR_NULL_EXTERNAL_COURSE_KEY = 900007744;
		/// <summary>
		/// 900007745-900007750 are unassigned, and the numbering resumes at 900007751.
		/// </summary>
		public const int ERR_DITO_REJECT_DUP_EXTERNAL_COURSE_KEYS = 900007751;
		public const int ERR_DITO_REJECT_EXTERNAL_COURSE_KEY_ALREADY_EXISTS = 900007752;
		public const int ERR_DITO_REJECT_DUP_DCLASS_NAMES = 900007753;
		public const int ERR_DITO_REJECT_MULTIPLE_CLASS_NAME_EXISTS = 900007754;
		public const int ERR_DITO_REJECT_DCLASS_NAME_NOT_FOUND = 900007755;
		public const int ERR_DITO_REJECT_USER_WKS_NAME_NOT_FOUND = 900007756;
		public const int ERR_DITO_READ_BULK_IMPORT_USER_WKS_FAILED = 900007757;
		public const int ERR_DITO_REJECT_USER_WKS_NAME_INVALID_MAC_ADDRESS = 900007758;
		public const int ERR_DITO_REJECT_USER_WKS_NAME_INVALID_IPV4_ADDRESS = 900007759;
		/// <summary>
		/// 900007760 is unassigned, as are 900007763-900007769.
		/// </summary>
		public const int ERR_DITO_REJECT_DUP_EXTERNAL_PERSON_KEYS = 900007761;
		public const int ERR_DITO_REJECT_EXTERNAL_PERSON_KEY_ALREADY_EXISTS = 900007762;
		public const int ERR_DITO_MIGRATION_FAILS_WITH_CURRENT_SETTINGS = 900007770;
		public const int ERR_DITO_DELIMITERS_NOT_FOUND_OR_DO_NOT_MATCH_IMPORT_DEFINITION = 900007771;
		/// <summary>
		/// 900007772-900007779 are unassigned.
		/// </summary>
		public const int ERR_DITO_REJECT_EMPTY_STRING_NOT_ALLOWED = 900007780;
		public const int ERR_DITO_REJECT_INVALID_USERID = 900007781;
		public const int ERR_DITO_REJECT_INVALID_EXTERNAL_PERSON_KEY = 900007782;
		public const int ERR_DITO_REJECT_INVALID_NEW_EXTERNAL_PERSON_KEY = 900007783;
		public const int ERR_DITO_REJECT_SINGLE_OR_DOUBLE_QUOTES_AROUND_FIELD_NOT_ALLOWED = 900007784;
		public const int ERR_DITO_REJECT_CHANGING_DITO_ADMIN_USER_NOT_ALLOWED = 900007785;
		public const int ERR_DITO_REJECT_ILLEGAL_CHARS_IN_STRING_FIELD = 900007786;
		/// <summary>
		/// 900007787-900007789 are the only DITO codes with texts in getMessage.
		/// </summary>
		public const int ERR_DITO_INSERT_PROCESS_DUPLICATE_PROCESS_NAME = 900007787;
		public const int ERR_DITO_INSERT_PROCESS_MISSING_PARMETER = 900007788;
		public const int ERR_DITO_INSERT_PROCESS_SERVER_ERROR = 900007789;
		/// <summary>
		/// 900007790-900007794 are unassigned before these instance codes.
		/// </summary>
		public const int ERR_DITO_INST_NAME_NOT_FOUND_ERROR = 900007795;
		public const int ERR_DITO_INST_AND_SHORTNAME_INSTID_MISMATCH_ERROR = 900007796;
		public const int ERR_DITO_PARMS_MISSING_FOR_INSTID_ERROR = 900007797;
		public const int ERR_DITO_EPK_MISSING_ECK_EXISTS = 900007798;
		public const int ERR_DITO_ECK_MISSING_EPK_EXISTS = 900007799;

		#endregion

		// Codes for errors that are based on return codes.  This is more dynamic than
		//    loading them from the Messages.xml file.
		public const int ERR_60_CLIENT_SIGNON = 910000001;
		/// <summary>
		/// getMessage maps 910000002 and 910000003 to the same ERR_5X_TO_60_MCR_INIT text, and
		/// 910000001 and 910000004 to ERR_60_MCR_INIT. This one does not get a SIGNON-specific
		/// text.
		/// </summary>
		public const int ERR_5X_TO_60_SERVER_SIGNON = 910000002;
		/// <summary>
		/// IsCustomMessageError returns true for every code from 910000001 to 910000006.
		/// </summary>
		public const int ERR_5X_TO_60_MCR_INIT = 910000003;
		public const int ERR_60_MCR_INIT = 910000004;
		/// <summary>
		/// 910000005 and 910000006 each have a text of their own.
		/// </summary>
		public const int ERR_54_OLD_VER_MCR_INIT = 910000005;
		public const int ERR_SERVER_LICENSE_OUTDATED = 910000006;

		/// <summary>
		/// GetClientParms failure
		/// </summary>
		public const int ERR_GET_DEFAULT_VERSION = 980000001;
		/// <summary>
		/// UpdateClientParms failure
		/// </summary>
		public const int ERR_UPDATE_DEFAULT_VERSION = 980000002;
		/// <summary>
		/// UpdateClientParms failure
		/// </summary>
		public const int ERR_GET_DEFAULT_VERSION_UPDATE = 980000003;
		/// <summary>
		/// UpdateClientParms failure
		/// </summary>
		public const int ERR_UPDATE_DEFAULT_VERSION_UPDATE = 980000004;

		/// <summary>
		/// Update failure for setting session_defaults to block aero preview
		/// </summary>
		public const int ERR_UPDATE_BLOCK_AERO_PREVIEW = 980000050;

		#region Notebook and image loader codes
		// Names the notebook and image loaders use, pointed at the codes above where one has the
		// same meaning; the two without one get their own numbers.
		public const int DK_ERR_NONE = SUCCESS;
		/// <summary>
		/// Each alias is a const expression over a code above, so it carries that code's value at
		/// compile time. DK_ERR_INCOMPATIBLE is the only alias for which IsWarning returns true.
		/// </summary>
		public const int DK_ERR_INCOMPATIBLE = WARN_NOTEBOOK_INCOMPATIBLE;
		/// <summary>
		/// 900001008 has a text in getMessage, so DK_ERR_ALLOC gets that text.
		/// </summary>
		public const int DK_ERR_ALLOC = ERR_NORDEDOR_LOAD_OUT_OF_MEMORY;
		public const int DK_ERR_NBFILE_EMPTY = ERR_NOREAD_NOTEBOOKDATA;
		public const int DK_ERR_NOTFOUND = ERR_DIMAGE_NOT_FOUND;
		/// <summary>
		/// DK_ERR_FILE_NOT_FOUND and IMG_SERVER_FILE_NOT_FOUND have equal values, so a single
		/// switch cannot use both as case labels.
		/// </summary>
		public const int DK_ERR_FILE_NOT_FOUND = ERR_NO_IMAGE;
		/// <summary>
		/// DK_ERR_PRIMARY_KEY resolves to 900012627, outside the 9000100xx run, and getMessage has
		/// no case for it.
		/// </summary>
		public const int DK_ERR_PRIMARY_KEY = ERR_DATA_SAVEIMG_PK_VIOLATION;
		public const int IMG_SERVER_FILE_NOT_FOUND = ERR_NO_IMAGE;
		public const int IMG_SAVE_TO_SERVER_FAIL = ERR_SERVER_SAVEIMAGE;
		/// <summary>
		/// NET_SERVERCONNECTION_DIED is 900001101, so IsCommunicationError returns true for it.
		/// </summary>
		public const int NET_SERVERCONNECTION_DIED = ERR_WEB_CONNECTION_CLOSED;
		/// <summary>A local file (an image file on this machine) is missing.</summary>
		public const int FILE_NOT_FOUND = 900000600;
		/// <summary>No server connection object exists (not signed on).</summary>
		public const int DK_ERR_BADCLASS = 900000601;
		#endregion

		/// <summary>
		/// True for 800000000 through 899999999, bounds included. The lower bound follows
		/// WARN_INVALID_NORDEDOR_SERVER; the upper bound is a literal, so changing that constant
		/// moves only the start of the range.
		/// </summary>
		public static bool IsWarning(int nError)
		{
			// The upper bound covers every constant in the warning region, the highest being
			// 800001500. Admin codes fall below the range and error codes above it.
			return (nError >= WARN_INVALID_NORDEDOR_SERVER && nError <= 899999999);
		}

		/// <summary>
		/// True for the web block 900001100-900001199, bounds included, plus exactly ERR_DATACOM
		/// and ERR_NOREAD_NORDEDOR. Codes such as ERR_TCP_CLIENT_CONNECT are not counted.
		/// </summary>
		public static bool IsCommunicationError(int nError)
		{
			// For example, 900001150, which no constant uses, returns true by range. 900040015
			// returns false, because only two exact values outside the block are accepted.
			return (nError >= ERR_WEB_CONNECTION_FAILURE && nError <= 900001199) ||
				nError == ERR_DATACOM || nError == ERR_NOREAD_NORDEDOR;
		}

		/// <summary>
		/// True for 900020000-900020042, bounds included. A new media code above 900020042 is not
		/// classified until the literal upper bound is raised.
		/// </summary>
		public static bool IsMediaError(int nError)
		{
			// For example, the unassigned 900020006 returns true, and 900020043 returns false.
			return nError >= ERR_MEDIA_DCLASS_NOT_FOUND && nError <= 900020042;
		}

		/// <summary>
		/// Half-open range: 910000000 is included and 920000000 is not. The 980000000 codes are
		/// therefore not custom-message errors.
		/// </summary>
		public static bool IsCustomMessageError(int nError)
		{
			// 910000000 itself, which no constant uses, returns true, and 919999999 is the last
			// value accepted.
			return nError >= 910000000 && nError < 920000000;
		}

		#region Messages From 5.1

		/// <summary>
		/// Server-registered texts keyed by code. getMessage checks this before the built-in
		/// switch. The dictionary is static and shared by all callers, and the shown code takes no
		/// lock around reads or writes.
		/// </summary>
		private static System.Collections.Generic.Dictionary<int, string> ServerMessageDictionary = new System.Collections.Generic.Dictionary<int, string>();

		/// <summary>
		/// Registering a code a second time replaces the earlier text, so the last registration
		/// wins. A null message is stored as given and getMessage will then return null for that
		/// code.
		/// </summary>
		public static void AddDefinition(int retCode, string message)
		{
			// The explicit check avoids the exception Dictionary.Add throws for a key that is
			// already present.
			if (ServerMessageDictionary.ContainsKey(retCode))
				ServerMessageDictionary[retCode] = message;
			else
				ServerMessageDictionary.Add(retCode, message);
		}

		/// <summary>
		/// Turns a code into display text. sitNum picks a variant for a few codes and is ignored by
		/// all others. A code with no case returns the ERR_DEFAULT text followed by the number; for
		/// example, 900000005 gives ERR_DEFAULT + "900000005".
		/// </summary>
		public static string getMessage(int msgNum, int sitNum)
		{
			// Server-registered text takes precedence, including over codes with built-in
			// variants, and sitNum is not consulted on this path.
			if (ServerMessageDictionary.ContainsKey(msgNum))
				return ServerMessageDictionary[msgNum];

			// Every branch below, the default included, assigns sReturn, so this starting value is
			// replaced on every path.
			string sReturn = string.Empty;

			// Case labels are integer literals, and C# requires them to be distinct. Each number
			// therefore reaches at most one branch, and constants that share a value, such as
			// 900000100, share its text.
			switch (msgNum)
			{
				// Each label matches one value, so the order of the cases has no effect on the
				// result.
				case 500000001:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_DELETE_SESSION;
					break;
				case 500000002:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_CREATE_USER_FAILED;
					break;
				case 500000003:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_BULK_USERWKS_EMPTY;
					break;
				case 500000006:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_BULK_USERWKS_DUP_DATA;
					break;
				case 500000007:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_BULK_USERWKS_INS_DATA;
					break;
				case 500000008:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_BULK_USERWKS_UPD_DATA;
					break;
				case 500000009:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_USERWKS_INSERT_EXISTS;
					break;
				case 500000010:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_USERWKS_UPDATE_NOTFOUND;
					break;
				case 500000036:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_NO_AUDIO_STATISTICS;
					break;
				case 500000037:
					sReturn = NordeDor.Common.Properties.Resources.ERR_ADM_NO_SEMESTER_AUDIO_STATISTICS;
					break;

				// 800000001 has one text for sitNum 1300 and a default text for any other value.
				case 800000001:
					if (sitNum == 1300)
						sReturn = NordeDor.Common.Properties.Resources.WARN_INVALID_INSTID_OR_SHORTNAME_1300;
					else
						sReturn = NordeDor.Common.Properties.Resources.WARN_INVALID_INSTID_OR_SHORTNAME_DEFAULT;
					break;
				case 800000002:
					sReturn = NordeDor.Common.Properties.Resources.WARN_NO_DUSER_RECORD;
					break;
				case 800000003:
					sReturn = NordeDor.Common.Properties.Resources.WARN_INVALID_PASSWORD;
					break;
				case 800000004:
					sReturn = NordeDor.Common.Properties.Resources.WARN_DUSER_BLOCKED;
					break;
				case 800000005:
					sReturn = NordeDor.Common.Properties.Resources.WARN_DUSER_ALLREADYEXISTS;
					break;
				case 800000006:
					sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_EXISTS;
					break;
				case 800000007:
					// For 800000007 and 800000008, sitNum 1003 and 1004 each get their own text,
					// and any other value gets the default text.
					switch (sitNum)
					{
						case 1003:
							sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_TOOBIG_1003;
							break;
						case 1004:
							sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_TOOBIG_1004;
							break;
						default:
							sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_TOOBIG_DEFAULT;
							break;
					}
					break;
				// 800000008 follows the same three-way pattern as 800000007, with its own texts.
				case 800000008:
					switch (sitNum)
					{
						case 1003:
							sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_INCOMPATIBLE_1003;
							break;
						case 1004:
							sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_INCOMPATIBLE_1004;
							break;
						default:
							sReturn = NordeDor.Common.Properties.Resources.WARN_NOTEBOOK_INCOMPATIBLE_DEFAULT;
							break;
					}
					break;
				// For sitNum 1003 or 1004 this returns an empty string, not the default text, so
				// callers receive no message for those cases.
				case 800000009:
					switch (sitNum)
					{
						case 1003:
						case 1004:
							sReturn = string.Empty;	// These errors can't match here, we'll have to look at this issue in 5.1 dev...
							break;
						default:
							sReturn = NordeDor.Common.Properties.Resources.WARN_SPACE_LIMIT_REACHED_DEFAULT;
							break;
					}
					break;
				case 800000010:
					sReturn = NordeDor.Common.Properties.Resources.WARN_ALREADY_SIGNED_IN;
					break;
				case 800000011:
					sReturn = NordeDor.Common.Properties.Resources.WARN_OE_DUSER_DISABLED;
					break;
				case 800000012:
					sReturn = NordeDor.Common.Properties.Resources.WARN_INVALID_DISKLIMIT;
					break;
				// 800000013, 800000018, 800000019 and 800000020 have no case and return the
				// ERR_DEFAULT text with the number.
				case 800000014:
					sReturn = NordeDor.Common.Properties.Resources.WARN_DCLASS_MCR_NOT_ALLOWED;
					break;
				case 800000015:
					sReturn = NordeDor.Common.Properties.Resources.WARN_MCR_DCLASS_RESTRICTED;
					break;
				case 800000016:
					sReturn = NordeDor.Common.Properties.Resources.WARN_AUTH_TYPE_DISABLES_OE;
					break;
				case 800000017:
					sReturn = NordeDor.Common.Properties.Resources.WARN_INVALID_INPUT;
					break;

				case 800000021:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALPERSONKEY_ALLREADYEXISTS;
					break;
				case 800000022:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALPERSONKEY_EMPTY_OR_2_CHARS;
					break;
				case 800000023:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALPERSONKEY_INVALID;
					break;
				case 800000024:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALPERSONKEY_CANT_USE_QUOTES;
					break;

				case 800000025:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALCOURSEKEY_ALLREADYEXISTS;
					break;
				case 800000026:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALCOURSEKEY_EMPTY_OR_2_CHARS;
					break;
				case 800000027:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALCOURSEKEY_INVALID;
					break;
				case 800000028:
					sReturn = NordeDor.Common.Properties.Resources.WARN_EXTERNALCOURSEKEY_CANT_USE_QUOTES;
					break;

				case 800001000:
					sReturn = NordeDor.Common.Properties.Resources.WARN_MC_ALREADY_VOTED;
					break;
				case 800001500:
					sReturn = NordeDor.Common.Properties.Resources.WARN_MCR_MC_ALREADY_VOTED;
					break;

				// Appends the constant, not msgNum. The two are equal here because this case
				// matches only 900004.
				case 900000004:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DATACOM + "(" + ERR_DATACOM.ToString() + ")";
					break;
				case 900000011:
					// For 900000011 the result is the resource text followed directly by
					// "(900000011)"; no space is added before the parenthesis.
					sReturn = NordeDor.Common.Properties.Resources.ERR_UNKNOWN_TRANSACTION + "(" + msgNum.ToString() + ")";
					break;

				// 900000100 is also ERR_NOREAD_PREFS. That code gets the UPDATE_DUSER text.
				case 900000100:
					sReturn = NordeDor.Common.Properties.Resources.ERR_UPDATE_DUSER;
					break;
				case 900000101:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSERT_NODE;
					break;
				case 900000102:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NO_NODE;
					break;
				case 900000103:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NO_DUSER;
					break;
				case 900000104:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INVALID_OLD_ZFIELD;
					break;
				// 900000107 is ERR_NO_NOTEBOOK, but the text is the NO_NOTEBOOK51 one, the same as
				// case 900000199.
				case 900000107:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NO_NOTEBOOK51;
					break;
				// Only sitNum 2000 selects the alternative already-started text.
				case 900000109:
					if (sitNum == 2000)
						sReturn = NordeDor.Common.Properties.Resources.ERR_SESSION_ALREADY_STARTED_2000;
					else
						sReturn = NordeDor.Common.Properties.Resources.ERR_SESSION_ALREADY_STARTED_DEFAULT;
					break;
				case 900000110:
					sReturn = NordeDor.Common.Properties.Resources.ERR_SESSION_NOT_STARTED;
					break;
				case 900000115:
					sReturn = NordeDor.Common.Properties.Resources.ERR_HIGHER_AUTHORITY_REQUIRED;
					break;
				case 900000118:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DELETE_NODE;
					break;
				case 900000124:
					sReturn = NordeDor.Common.Properties.Resources.ERR_TOO_MANY_DCLASSUSER_RECS;
					break;
				case 900000128:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NO_INSTRUCTOR_DUSER;
					break;
				case 900000135:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DLAB_WKS_ALREADYEXISTS;
					break;
				case 900000150:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MONITOR_SETTINGS_UPDATE;
					break;
				case 900000151:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MEDIA_SETTINGS_UPDATE;
					break;

				// 900000178 is ERR_DCLASS_COPY_RIGHTS, yet this case returns the EXTEND_RIGHTS
				// text, the same as 900000179.
				case 900000178:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASS_EXTEND_RIGHTS;
					break;
				case 900000179:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASS_EXTEND_RIGHTS;
					break;
				case 900000180:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DUSER_BULK_IMPORT;
					break;
				case 900000181:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASS_BULK_IMPORT;
					break;
				case 900000182:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASS_USER_BULK_IMPORT;
					break;
				case 900000192:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTHENTICATION_NO_DUSER;
					break;
				case 900000195:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASS_NO_COPYEXTEND_SEMBASED;
					break;
				case 900000199:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NO_NOTEBOOK51;
					break;

				// 900000301 is ERR_NO_AUDIO_FILE and returns the same record-not-found text as
				// 900000311.
				case 900000301:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DAUDIO_RECORD_NOT_FOUND;
					break;
				case 900000302:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NOT_AUTHORIZED;
					break;
				case 900000311:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DAUDIO_RECORD_NOT_FOUND;
					break;
				case 900000316:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DAUDIO_WMENCODER_MISSING;
					break;
				case 900000317:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DAUDIO_WMENCODER_FAILED;
					break;
				case 900000318:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DAUDIO_ENCODER_NO_SUPPORTED_INPUT;
					break;
				case 900000325:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUDIO_ACTION_CANCELED;
					break;
				case 900000350:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_CHAT_UPDATE_PERMISSION;
					break;
				case 900000352:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASS_DUPLICATE_EXTERNAL_COURSE_KEY;
					break;
				case 900000353:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DUSER_DUPLICATE_EXTRENAL_PERSON_KEY;
					break;
				case 900000354:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASSUSER_EXTERNAL_COURSE_KEY_DUPLICATE;
					break;
				case 900000355:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DCLASSUSER_EXTERNAL_COURSE_KEY_MISMATCH;
					break;

				case 900000500:
					sReturn = NordeDor.Common.Properties.Resources.ERR_PPT_ASSEMBLIES_NOT_FOUND;
					break;
				case 900000501:
					sReturn = NordeDor.Common.Properties.Resources.ERR_PPT_APP_INITIALIZATION;
					break;
				case 900000502:
					sReturn = NordeDor.Common.Properties.Resources.ERR_PPT_SAVE_CANCELLED;
					break;
				case 900000504:
					sReturn = NordeDor.Common.Properties.Resources.ERR_PPT_PPTX_SUPPORT_NOT_FOUND;
					break;

				case 900001005:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NORDEDOR_SAVE_OUT_OF_MEMORY;
					break;
				// 900001006 and 900001007 both return the save I/O error text.
				case 900001006:
				case 900001007:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NORDEDOR_SAVE_IO_ERROR;
					break;
				case 900001008:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NORDEDOR_LOAD_OUT_OF_MEMORY;
					break;
				case 900001009:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NORDEDOR_AUDIOFILE_DOES_NOT_EXIST;
					break;
				case 900001010:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NORDEDOR_FILE_IS_ZERO_LENGTH;
					break;

				// For the web codes in this group, sitNum 6162 selects a variant text; any other
				// value gets the default.
				case 900001100:
					if (sitNum == 6162)
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_CONNECTION_FAILURE_6162;
					else
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_CONNECTION_FAILURE_DEFAULT;
					break;
				// 900001102 has a single text. Among the web codes, only 900001100, 900001104,
				// 900001109 and 900001114 consult sitNum.
				case 900001102:
					sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_KEEP_ALIVE_FAILURE;
					break;
				case 900001104:
					if (sitNum == 6162)
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_NAME_RESOLUTION_FAILURE_6162;
					else
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_NAME_RESOLUTION_FAILURE_DEFAULT;
					break;
				case 900001106:
					sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_PROTOCOL_ERROR;
					break;
				case 900001108:
					sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_RECEIVE_FAILURE;
					break;
				case 900001109:
					if (sitNum == 6162)
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_REQUEST_CANCELED_6162;
					else
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_REQUEST_CANCELED_DEFAULT;
					break;
				case 900001114:
					if (sitNum == 6162)
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_TIMEOUT_6162;
					else
						sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_TIMEOUT_DEFAULT;
					break;
				case 900001115:
					sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_TRUST_FAILURE;
					break;
				case 900001170:
					sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_PROXY_AUTHENTICATION;
					break;
				case 900001171:
					sReturn = NordeDor.Common.Properties.Resources.ERR_WEB_PROXY_BADGATEWAY;
					break;

				// Moved from 5.1.2 to 6
				case 900006041:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_REQUIRES_HIGHER_VERSION;
					break;
				case 900006055:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_HANDLE_TAKEN_USERS;
					break;
				case 900006057:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_UPDATE_WKS_EX;
					break;
				case 900006058:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_DO_REFRESH_EX;
					break;
				case 900006059:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_DO_ATTENTION_EX;
					break;
				case 900006060:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_DO_APPBLOCK_EX;
					break;
				case 900006062:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_DO_DETAILS_EX;
					break;
				// 900006063 and 900006064 share the get-selection text.
				case 900006063:
				case 900006064:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_GET_SELECTION_EX;
					break;
				// The number is concatenated directly onto the text, with no separator.
				case 900006066:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_IMGVIEWER_EX + msgNum.ToString();
					break;
				case 900006067:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_REFRESH_CLICK_EX;
					break;
				case 900006068:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_BLOCK_CLICK_EX;
					break;
				case 900006069:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_ATTN_CLICK_EX;
					break;
				case 900006070:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_DETAIL_CLICK_EX;
					break;
				case 900006071:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_START_FORM_EX;
					break;
				case 900006091:
					sReturn = NordeDor.Common.Properties.Resources.ERR_API_GETWINUSER_EX;
					break;
				// The three send-packet codes, 900006147 to 900006149, share the async-callback
				// text.
				case 900006147:
				case 900006148:
				case 900006149:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_RC_SENDPACKET_ASYNC_CB_EX;
					break;
				case 900006162:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_FILETRANSFER_SEND_FILE_GROUP;
					break;
				case 900006163:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_FILETRANSFER_SEND_FILE_EX;
					break;
				case 900006611:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_FILETRANSFER_ACCESS_EX;
					break;

				// 900007003 is ERR_AUTH_INVALID_PASSWORD. It is distinct from the warning
				// WARN_INVALID_PASSWORD (800000003), which has its own case above.
				case 900007003:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_INVALID_PASSWORD;
					break;
				case 900007101:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_NOT_FOUND;
					break;
				case 900007103:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_NOTCONFIGURED;
					break;
				case 900007114:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_LDAP_EXCEPTION;
					break;
				case 900007118:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_LDAP_INVALID_UNAME;
					break;
				case 900007119:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_LDAP_MALFORMED_FILTER;
					break;
				case 900007202:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_DATSRV_NO_USER_DATA;
					break;
				case 900007203:
					sReturn = NordeDor.Common.Properties.Resources.ERR_AUTH_DATSRV_EXCEPTION;
					break;
				case 900007552:
					sReturn = NordeDor.Common.Properties.Resources.ERR_SESSION_TOO_MANY_USERS;
					break;
				case 900007554:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MCR_TOO_MANY_USERS;
					break;

				#region Data Import Tool Online ErrorCodes (900007701 ... 900007799)

				case 900007787:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DITO_INSERT_PROCESS_DUPLICATE_PROCESS_NAME;
					break;
				case 900007788:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DITO_INSERT_PROCESS_MISSING_PARMETER;
					break;
				case 900007789:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DITO_INSERT_PROCESS_SERVER_ERROR;
					break;

				#endregion

				case 900007801:
					sReturn = NordeDor.Common.Properties.Resources.ERR_LOGSERVICE_EMAIL_SEND_FAILED;
					break;
				case 900007806:
					sReturn = NordeDor.Common.Properties.Resources.ERR_LOGCLIENT_SEND_LIMIT_REACHED;
					break;

				case 900009002:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MB_RECEIVER_CONNECT;
					break;
				case 900009003:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MB_RECEIVER_SEND;
					break;
				case 900009004:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MB_RECEIVER_RECEIVE;
					break;
				case 900009012:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MB_DYKNOWPRESENT;
					break;

				case 900010011:
					sReturn = NordeDor.Common.Properties.Resources.ERR_TCP_CLIENT_CONNECT;
					break;
				case 900010014:
					sReturn = NordeDor.Common.Properties.Resources.ERR_XML_READ;
					break;
				case 900010018:
					sReturn = NordeDor.Common.Properties.Resources.ERR_EXPIRED_OR_INVALID_KEY;
					break;
				case 900010032:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NOT_ENOUGH_DISK_SPACE_TO_SAVE;
					break;
				case 900010034:
					sReturn = NordeDor.Common.Properties.Resources.ERR_DUPLICATE_KEY;
					break;
				case 900010035:
					sReturn = NordeDor.Common.Properties.Resources.ERR_NEW_KEY_INVALID;
					break;
				case 900010058:
					sReturn = NordeDor.Common.Properties.Resources.ERR_SIGNON_V4_TO_V5;
					break;
				case 900010060:
					sReturn = NordeDor.Common.Properties.Resources.ERR_V5_TO_V4_ERROR;
					break;
				case 900010091:
					sReturn = NordeDor.Common.Properties.Resources.ERR_SIGNON_V54_TO_V52;
					break;
				case 900010094:
					sReturn = NordeDor.Common.Properties.Resources.ERR_SIGNON_V55_TO_V53;
					break;

				case 900020000:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MEDIA_DCLASS_NOT_FOUND;
					break;
				case 900020001:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MEDIA_USER_NOT_FOUND;
					break;
				case 900020002:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MEDIA_POSSIBLE_CLOSE_FAIL;
					break;
				case 900020004:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MEDIA_INT_INST_CONFIG;
					break;
				case 900020011:
					sReturn = NordeDor.Common.Properties.Resources.ERR_MEDIA_ALREADY_STARTED;
					break;

				case 900030000:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_INST_EX;
					break;
				case 900030001:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_INST_VERSION;
					break;
				case 900030002:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_AUTHENTICATION;
					break;
				case 900030003:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_TRUST_DOMAIN;
					break;
				case 900030004:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DUSERTYPE_GROUP;
					break;
				case 900030005:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_AUTHFIELD_MAP;
					break;
				case 900030006:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DUSER_AUTO;
					break;
				case 900030007:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DCLASS_AUTO;
					break;
				case 900030009:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_APPBLKRULE;
					break;
				case 900030010:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_USER_WKS;
					break;
				case 900030011:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DLAB;
					break;
				case 900030012:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DLAB_WKS;
					break;
				case 900030013:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DUSER;
					break;
				case 900030014:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DCLASS;
					break;
				case 900030015:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_ATTENDANCE;
					break;
				case 900030016:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_ATTENDANCE_DETAIL;
					break;
				case 900030017:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DCLASSUSER;
					break;
				case 900030018:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_NOTEBOOK;
					break;
				case 900030019:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_NOTEBOOKIMAGE;
					break;
				case 900030020:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_DIMAGE;
					break;
				case 900030021:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_SETUP;
					break;
				case 900030022:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTIMPORT_SEMESTER;
					break;
				case 900030023:
					sReturn = NordeDor.Common.Properties.Resources.ERR_INSTEXPORT;
					break;

				case 900090000:
					sReturn = NordeDor.Common.Properties.Resources.ERR_RETURNBOARDZERO_INVALID;
					break;

				// Paired codes share a text: 910000001 with 910000004, and 910000002 with
				// 910000003.
				case 910000001:
				case 910000004:
					sReturn = NordeDor.Common.Properties.Resources.ERR_60_MCR_INIT;
					break;
				case 910000002:
				case 910000003:
					sReturn = NordeDor.Common.Properties.Resources.ERR_5X_TO_60_MCR_INIT;
					break;
				case 910000005:
					sReturn = NordeDor.Common.Properties.Resources.ERR_54_OLD_VER_MCR_INIT;
					break;
				case 910000006:
					sReturn = NordeDor.Common.Properties.Resources.ERR_SERVER_LICENSE_OUTDATED;
					break;

				// 980000001-980000004 have texts, but 980000050 has none and returns the default
				// text with its number.
				case 980000001:
					sReturn = NordeDor.Common.Properties.Resources.ERR_GET_DEFAULT_VERSION;
					break;
				case 980000002:
					sReturn = NordeDor.Common.Properties.Resources.ERR_UPDATE_DEFAULT_VERSION;
					break;
				case 980000003:
					sReturn = NordeDor.Common.Properties.Resources.ERR_GET_DEFAULT_VERSION_UPDATE;
					break;
				case 980000004:
					sReturn = NordeDor.Common.Properties.Resources.ERR_UPDATE_DEFAULT_VERSION_UPDATE;
					break;

				// Any code without a case, including success (0), gets the generic text followed
				// by the number.
				default:
					// msgNum.ToString() uses the default format, so no padding or digit grouping
					// is added. For 900000001 the result is the ERR_DEFAULT text immediately
					// followed by "900000001".
					sReturn = NordeDor.Common.Properties.Resources.ERR_DEFAULT + msgNum.ToString();
					break;
			}

			return sReturn;

		}	// END public string getMessage( int msgNum, int sitNum )

		/// <summary>
		/// Same lookup with sitNum 0. Zero matches none of the variant values (1003, 1004, 1300,
		/// 2000, 6162), so codes that have variants get their default text.
		/// </summary>
		public static string getMessage(int msgNum)
		{
			// The result equals getMessage(msgNum, 0). A registered definition is still returned
			// unchanged, because the dictionary check comes before any use of sitNum.
			return getMessage(msgNum, 0);
		}

		#endregion Messages From 5.1
	}
}
