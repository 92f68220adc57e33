/*
 * Wraps a TAPI 2.x line application. The constructor calls lineInitializeEx with a callback
 * delegate, negotiates an API version for each device and builds one CLine per device ID; lines
 * that fail negotiation or capability reading are marked invalid. Callers pick a voice line with
 * GetVoiceLines or GetLineByFilter, open it, and place or drop calls with DialNumber and HangUp.
 * TAPI reports state changes through LineCallbackProc, which turns LINE_CALLSTATE messages into
 * PhoneEvent and fetches the caller ID of offered calls. The application handle and the delegate
 * must stay alive until Dispose closes each line and shuts TAPI down.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Tapi2Lib
{
    // TAPI 2.x application: lineInitializeEx, the line devices and their call events
    public class CTapi : IDisposable
    {
        #region tapi.h constants and structures
        /// <summary>
        /// The error codes have the high bit set, so the enum is uint; only LINEERR_OK (0) counts
        /// as success anywhere in this class.
        /// </summary>
        public enum LineErrReturn : uint
        {
            LINEERR_OK = 0,
            LINEERR_BADDEVICEID = 0x80000002,
            LINEERR_INCOMPATIBLEAPIVERSION = 0x8000000C,
            LINEERR_INVALAPPHANDLE = 0x80000014,
            LINEERR_INVALCALLHANDLE = 0x80000018,
            LINEERR_INVALCALLPRIVILEGE = 0x8000001A,
            LINEERR_INVALLINEHANDLE = 0x8000002B,
            LINEERR_OPERATIONFAILED = 0x80000048,
            LINEERR_STRUCTURETOOSMALL = 0x8000004D
        }
        [Flags]
        public enum LineCallPrivilege : uint
        {
            LINECALLPRIVILEGE_NONE = 0x1,
            LINECALLPRIVILEGE_MONITOR = 0x2,
            LINECALLPRIVILEGE_OWNER = 0x4
        }
        /// <summary>
        /// These are the same values as LineCallPrivilege on a signed base type. GetLineByFilter
        /// casts this enum straight to LineCallPrivilege, which works only while both enums keep
        /// identical numbers.
        /// </summary>
        [Flags]
        public enum VBLineCallPrivilege
        {
            LINECALLPRIVILEGE_NONE = 0x1,
            LINECALLPRIVILEGE_MONITOR = 0x2,
            LINECALLPRIVILEGE_OWNER = 0x4
        }
        /// <summary>
        /// Each state is a single bit. LineCallbackProc casts dwParam1 to this enum unchecked, so a
        /// state missing here stays a bare number.
        /// </summary>
        public enum VBLineCallState
        {
            CS_IDLE = 0x1,
            CS_OFFERING = 0x2,
            CS_ACCEPTED = 0x4,
            CS_DIALTONE = 0x8,
            CS_DIALING = 0x10,
            CS_RINGBACK = 0x20,
            CS_BUSY = 0x40,
            CS_SPECIALINFO = 0x80,
            CS_CONNECTED = 0x100,
            CS_PROCEEDING = 0x200,
            CS_ONHOLD = 0x400,
            CS_CONFERENCED = 0x800,
            CS_ONHOLDPENDCONF = 0x1000,
            CS_ONHOLDPENDTRANSFER = 0x2000,
            CS_DISCONNECTED = 0x4000,
            CS_UNKNOWN = 0x8000
        }
        /// <summary>
        /// These options are plain values rather than bits, so they are not combined. The
        /// constructor copies the chosen option into dwOptions.
        /// </summary>
        public enum VBLineInitializeExOptions
        {
            LINEINITIALIZEEXOPTION_USEHIDDENWINDOW = 0x1,
            LINEINITIALIZEEXOPTION_USEEVENT = 0x2,
            LINEINITIALIZEEXOPTION_USECOMPLETIONPORT = 0x3
        }
        /// <summary>
        /// GetDecoder picks a decoder from this format. DBCS and BINARY fall through to the default
        /// decoder.
        /// </summary>
        public enum StringFormat
        {
            STRINGFORMAT_ASCII = 0x1,
            STRINGFORMAT_DBCS = 0x2,
            STRINGFORMAT_UNICODE = 0x3,
            STRINGFORMAT_BINARY = 0x4
        }
        [Flags]
        public enum LineMediaMode : uint
        {
            LINEMEDIAMODE_UNKNOWN = 0x2,
            LINEMEDIAMODE_INTERACTIVEVOICE = 0x4,
            LINEMEDIAMODE_AUTOMATEDVOICE = 0x8,
            LINEMEDIAMODE_DATAMODEM = 0x10
        }
        [Flags]
        public enum LineFeature : uint
        {
            LINEFEATURE_DEVSPECIFIC = 0x1,
            LINEFEATURE_FORWARD = 0x4,
            LINEFEATURE_MAKECALL = 0x8
        }
        [Flags]
        public enum LineBearerMode : uint
        {
            LINEBEARERMODE_VOICE = 0x1,
            LINEBEARERMODE_SPEECH = 0x2,
            LINEBEARERMODE_DATA = 0x10
        }
        [Flags]
        public enum LineAddressMode : uint
        {
            LINEADDRESSMODE_ADDRESSID = 0x1,
            LINEADDRESSMODE_DIALABLEADDR = 0x2
        }
        [Flags]
        public enum LineAddressSharing : uint
        {
            LINEADDRESSSHARING_PRIVATE = 0x1,
            LINEADDRESSSHARING_BRIDGEDEXCL = 0x2,
            LINEADDRESSSHARING_BRIDGEDNEW = 0x4,
            LINEADDRESSSHARING_BRIDGEDSHARED = 0x8,
            LINEADDRESSSHARING_MONITORED = 0x10
        }
        [Flags]
        public enum LineAddressCapFlags : uint
        {
            LINEADDRCAPFLAGS_DIALED = 0x20,
            LINEADDRCAPFLAGS_ORIGOFFHOOK = 0x40000
        }
        [Flags]
        public enum LineCardOption : uint
        {
            LINECARDOPTION_PREDEFINED = 0x1,
            LINECARDOPTION_HIDDEN = 0x2
        }
        [Flags]
        public enum LineDevCapFlags : uint
        {
            LINEDEVCAPFLAGS_CLOSEDROP = 0x20,
            LINEDEVCAPFLAGS_DIALBILLING = 0x40
        }
        [Flags]
        public enum LineAnswerMode : uint
        {
            LINEANSWERMODE_NONE = 0x1,
            LINEANSWERMODE_DROP = 0x2,
            LINEANSWERMODE_HOLD = 0x4
        }
        [Flags]
        public enum LineDevState : uint
        {
            LINEDEVSTATE_OTHER = 0x1,
            LINEDEVSTATE_RINGING = 0x2
        }
        [Flags]
        public enum LineDigitMode : uint
        {
            LINEDIGITMODE_PULSE = 0x1,
            LINEDIGITMODE_DTMF = 0x2
        }
        [Flags]
        public enum LineToneMode : uint
        {
            LINETONEMODE_CUSTOM = 0x1,
            LINETONEMODE_RINGBACK = 0x2,
            LINETONEMODE_BUSY = 0x4,
            LINETONEMODE_BEEP = 0x8
        }

        // LINE_ messages of the LINECALLBACK
        private const uint LINE_CALLSTATE = 2;

        /// <summary>
        /// The sequential layout must keep the field order of LINEDEVCAPS. The variable-length
        /// strings follow the fixed part, and each Size/Offset pair locates one of them counted in
        /// bytes from the start of the structure.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class linedevcaps
        {
            public uint dwTotalSize, dwNeededSize, dwUsedSize;
            public uint dwProviderInfoSize, dwProviderInfoOffset;
            public uint dwSwitchInfoSize, dwSwitchInfoOffset;
            public uint dwPermanentLineID;
            public uint dwLineNameSize, dwLineNameOffset;
            public uint dwStringFormat, dwAddressModes, dwNumAddresses, dwBearerModes, dwMaxRate, dwMediaModes;
            public uint dwGenerateToneModes, dwGenerateToneMaxNumFreq, dwGenerateDigitModes;
            public uint dwMonitorToneMaxNumFreq, dwMonitorToneMaxNumEntries, dwMonitorDigitModes;
            public uint dwGatherDigitsMinTimeout, dwGatherDigitsMaxTimeout;
            public uint dwMedCtlDigitMaxListSize, dwMedCtlMediaMaxListSize, dwMedCtlToneMaxListSize, dwMedCtlCallStateMaxListSize;
            public uint dwDevCapFlags, dwMaxNumActiveCalls, dwAnswerMode, dwRingModes, dwLineStates;
            public uint dwUUIAcceptSize, dwUUIAnswerSize, dwUUIMakeCallSize, dwUUIDropSize, dwUUISendUserUserInfoSize, dwUUICallInfoSize;
            /// <summary>
            /// Twelve uints cover three dial parameter sets of four each, matching the four-element
            /// DialParams of linecallparams.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 12)]
            public uint[] DialParams = new uint[12]; // MinDialParams, MaxDialParams, DefaultDialParams
            public uint dwNumTerminals, dwTerminalCapsSize, dwTerminalCapsOffset, dwTerminalTextEntrySize, dwTerminalTextSize, dwTerminalTextOffset;
            public uint dwDevSpecificSize, dwDevSpecificOffset;
            public uint dwLineFeatures;
            public uint dwSettableDevStatus, dwDeviceClassesSize, dwDeviceClassesOffset;
        }

        /// <summary>
        /// Only the fixed part of the address caps is mapped; dwAddressOffset and
        /// dwDevSpecificOffset point past it into the same buffer.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class lineaddresscaps
        {
            public uint dwTotalSize, dwNeededSize, dwUsedSize;
            public uint dwLineDeviceID;
            public uint dwAddressSize, dwAddressOffset;
            public uint dwDevSpecificSize, dwDevSpecificOffset;
            public uint dwAddressSharing, dwAddressStates, dwCallInfoStates, dwCallerIDFlags, dwCalledIDFlags, dwConnectedIDFlags;
            public uint dwRedirectionIDFlags, dwRedirectingIDFlags, dwCallStates, dwDialToneModes, dwBusyModes, dwSpecialInfo, dwDisconnectModes;
            public uint dwMaxNumActiveCalls, dwMaxNumOnHoldCalls, dwMaxNumOnHoldPendingCalls, dwMaxNumConference, dwMaxNumTransConf;
            public uint dwAddrCapFlags, dwCallFeatures;
            // the line and phone sharing possible on the address and its rings before no answer
            public uint dwLinePossible, dwPhonePossible, dwNumRingsNoAnswer;
        }

        [StructLayout(LayoutKind.Sequential)]
        public class linecallparams
        {
            public uint dwTotalSize, dwBearerMode, dwMinRate, dwMaxRate, dwMediaMode, dwCallParamFlags, dwAddressMode, dwAddressID;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 4)]
            public uint[] DialParams = new uint[4];
        }

        /// <summary>
        /// lineNegotiateAPIVersion fills this structure as an out parameter; the constructor stores
        /// it on each CLine.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct lineextensionid
        {
            public uint dwExtensionID0, dwExtensionID1, dwExtensionID2, dwExtensionID3;
        }

        /// <summary>
        /// hEvent is an IntPtr, so the union member is pointer-sized on both 32- and 64-bit
        /// processes. The constructor sets dwTotalSize from Marshal.SizeOf to match.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private class lineinitializeexparams
        {
            public uint dwTotalSize, dwNeededSize, dwUsedSize, dwOptions;
            public IntPtr hEvent; // a union with dwCompletionKey
        }
        #endregion

        #region tapi32.dll
        /// <summary>
        /// Parameters that are pointer-sized in LINECALLBACK are IntPtr, so the delegate matches on
        /// 32- and 64-bit processes.
        /// </summary>
        public delegate void LineCallback(IntPtr hDevice, uint dwMessage, IntPtr dwInstance, IntPtr dwParam1, IntPtr dwParam2, IntPtr dwParam3);

        /// <summary>
        /// TAPI reads apiVersion as the highest version the application asks for and writes back
        /// the version it grants. The constructor then uses that granted value as the upper bound
        /// for every device.
        /// </summary>
        [DllImport("Tapi32.dll", EntryPoint = "lineInitializeExW", CharSet = CharSet.Unicode)]
        private static extern LineErrReturn lineInitializeEx(out IntPtr lphLineApp, IntPtr hInstance, LineCallback lpfnCallback, string lpszFriendlyAppName, out uint lpdwNumDevs, ref uint lpdwAPIVersion, lineinitializeexparams lpLineInitializeExParams);
        [DllImport("Tapi32.dll")]
        private static extern LineErrReturn lineShutdown(IntPtr hLineApp);
        [DllImport("Tapi32.dll")]
        private static extern LineErrReturn lineNegotiateAPIVersion(IntPtr hLineApp, uint dwDeviceID, uint dwAPILowVersion, uint dwAPIHighVersion, out uint lpdwAPIVersion, out lineextensionid lpExtensionID);
        /// <summary>
        /// The caps buffer is taken as an IntPtr rather than a class, so the caller can allocate
        /// room for the variable part beyond the fixed fields.
        /// </summary>
        [DllImport("Tapi32.dll", EntryPoint = "lineGetDevCapsW")]
        public static extern LineErrReturn lineGetDevCaps(IntPtr hLineApp, uint dwDeviceID, uint dwAPIVersion, uint dwExtVersion, IntPtr lpLineDevCaps);
        [DllImport("Tapi32.dll", EntryPoint = "lineGetAddressCapsW")]
        public static extern LineErrReturn lineGetAddressCaps(IntPtr hLineApp, uint dwDeviceID, uint dwAddressID, uint dwAPIVersion, uint dwExtVersion, IntPtr lpAddressCaps);
        [DllImport("Tapi32.dll", EntryPoint = "lineOpenW")]
        public static extern LineErrReturn lineOpen(IntPtr hLineApp, uint dwDeviceID, out IntPtr lphLine, uint dwAPIVersion, uint dwExtVersion, LineCallback dwCallbackInstance, LineCallPrivilege dwPrivileges, LineMediaMode dwMediaModes, linecallparams lpCallParams);
        [DllImport("Tapi32.dll")]
        public static extern LineErrReturn lineClose(IntPtr hLine);
        [DllImport("Tapi32.dll", EntryPoint = "lineConfigDialogW", CharSet = CharSet.Unicode)]
        public static extern LineErrReturn lineConfigDialog(uint dwDeviceID, IntPtr hwndOwner, string lpszDeviceClass);
        [DllImport("Tapi32.dll", EntryPoint = "lineTranslateDialogW", CharSet = CharSet.Unicode)]
        public static extern LineErrReturn lineTranslateDialog(IntPtr hLineApp, uint dwDeviceID, uint dwAPIVersion, IntPtr hwndOwner, string lpszAddressIn);
        /// <summary>
        /// The result is an int: a positive value is an asynchronous request ID and a negative one
        /// an error. DialNumber passes it on unchanged.
        /// </summary>
        [DllImport("Tapi32.dll", EntryPoint = "lineMakeCallW", CharSet = CharSet.Unicode)]
        private static extern int lineMakeCall(IntPtr hLine, out IntPtr lphCall, string lpszDestAddress, uint dwCountryCode, IntPtr lpCallParams);
        [DllImport("Tapi32.dll")]
        private static extern int lineDrop(IntPtr hCall, IntPtr lpsUserUserInfo, uint dwSize);
        [DllImport("Tapi32.dll")]
        private static extern LineErrReturn lineDeallocateCall(IntPtr hCall);
        [DllImport("Tapi32.dll", EntryPoint = "lineGetCallInfoW")]
        private static extern LineErrReturn lineGetCallInfo(IntPtr hCall, IntPtr lpCallInfo);
        #endregion

        #region call events
        /// <summary>
        /// Holds the handle and caller ID of one call as delivered in a LINE_CALLSTATE message.
        /// Both are fixed at construction.
        /// </summary>
        public class CCall
        {
            private IntPtr m_hCall;
            private string m_CallerID;

            internal CCall(IntPtr hCall, string callerID)
            {
                m_hCall = hCall;
                m_CallerID = callerID;
            }
            public IntPtr hCall
            {
                get { return m_hCall; }
            }
            public string CallerID
            {
                get { return m_CallerID; }
            }
        }

        public class PhoneEventArgs : EventArgs
        {
            private VBLineCallState m_State;
            private CCall m_Call;

            internal PhoneEventArgs(VBLineCallState state, CCall call)
            {
                m_State = state;
                m_Call = call;
            }
            public VBLineCallState State
            {
                get { return m_State; }
            }
            public CCall Call
            {
                get { return m_Call; }
            }
        }

        public delegate void PhoneEventHandler(object sender, PhoneEventArgs e);
        /// <summary>
        /// Raised from LineCallbackProc, on the thread through which TAPI delivers the callback,
        /// once per call state message.
        /// </summary>
        public event PhoneEventHandler PhoneEvent;
        #endregion

        /// <summary>
        /// Becomes IntPtr.Zero after Dispose, which is what keeps a second Dispose from calling
        /// lineShutdown again.
        /// </summary>
        private IntPtr m_hTapi;
        private LineCallback m_CallBack;
        /// <summary>
        /// Holds every device, including invalid ones, in device ID order.
        /// </summary>
        private LineCollection m_Lines;

        public CTapi(string appName, uint apiVersion, IntPtr hInstance, VBLineInitializeExOptions options)
        {
            uint numDevs;
            lineinitializeexparams initParams = new lineinitializeexparams();
            // TAPI reads dwTotalSize to learn how much of the structure it may use.
            initParams.dwTotalSize = (uint)Marshal.SizeOf(initParams);
            initParams.dwOptions = (uint)options;
            // the delegate is kept in a field: TAPI calls it as long as the application is initialized
            m_CallBack = new LineCallback(LineCallbackProc);

            // On failure no lines are built and the constructor throws, naming the error code.
            LineErrReturn ret = lineInitializeEx(out m_hTapi, hInstance, m_CallBack, appName, out numDevs, ref apiVersion, initParams);
            if (ret != LineErrReturn.LINEERR_OK)
                throw new ApplicationException("lineInitializeEx: " + ret.ToString());

            // The capacity is the device count that lineInitializeEx reported.
            m_Lines = new LineCollection((int)numDevs);
            for (uint deviceID = 0; deviceID < numDevs; deviceID++)
            {
                CLine line = new CLine(this, deviceID);
                uint negotiated;
                // The lowest accepted version is fixed here, and apiVersion as returned by
                // lineInitializeEx is the highest. Only a LINEERR_OK result marks the line
                // compatible.
                line.m_IsCompatible = lineNegotiateAPIVersion(m_hTapi, deviceID, 0x00010004, apiVersion, out negotiated, out line.m_LineExtensionID) == LineErrReturn.LINEERR_OK;
                line.m_TapiNegotiatedVer = negotiated;
                // The || short-circuits, so GetDeviceCaps is not called on an incompatible line.
                // Address caps are read only when the device caps succeed.
                if (!line.m_IsCompatible || line.GetDeviceCaps() != LineErrReturn.LINEERR_OK)
                    line.LineValid = false;
                else
                    line.FillAddressCaps();
                // Invalid lines are added too, so a line's position in m_Lines equals its device
                // ID.
                m_Lines.Add(line);
            }
        }

        public IntPtr hTapi
        {
            get { return m_hTapi; }
        }
        public LineCallback CallBack
        {
            get { return m_CallBack; }
        }

        /// <summary>
        /// A new decoder is returned on each call because a Decoder keeps partial characters
        /// between calls. Unicode uses UTF-16 little-endian, and other formats use
        /// Encoding.Default, whose code page depends on the runtime and the system.
        /// </summary>
        public static Decoder GetDecoder(StringFormat format)
        {
            switch (format)
            {
                case StringFormat.STRINGFORMAT_UNICODE:
                    return new UnicodeEncoding().GetDecoder();
                case StringFormat.STRINGFORMAT_ASCII:
                    return Encoding.ASCII.GetDecoder();
                default:
                    return Encoding.Default.GetDecoder();
            }
        }

        // the valid voice lines: they can make calls with interactive voice
        public LineCollection GetVoiceLines()
        {
            // A new collection is built on each call, so later changes to a line's validity show
            // up on the next call.
            LineCollection voiceLines = new LineCollection();
            foreach (CLine line in m_Lines)
                if (line.LineValid && line.IsVoiceLine()) voiceLines.Add(line);
            return voiceLines;
        }

        /// <summary>
        /// the line with the device id whose provider info is provider (empty matches any);
        /// else the first line of that provider. With openLine the line is opened with priv.
        /// </summary>
        public CLine GetLineByFilter(int deviceID, string provider, bool openLine, VBLineCallPrivilege priv)
        {
            CLine found = null;
            foreach (CLine line in GetVoiceLines())
            {
                bool sameProvider = string.IsNullOrEmpty(provider) || line.ProviderInfo == provider;
                if (sameProvider && line.DeviceID == deviceID) { found = line; break; }
                if (sameProvider && found == null && !string.IsNullOrEmpty(provider)) found = line;
            }
            // Nothing is opened when no line matched. When lineOpen fails, the exception replaces
            // the result even though a line was found.
            if (found != null && openLine)
            {
                LineErrReturn ret = found.LineOpen(found.DeviceID, (LineCallPrivilege)priv);
                if (ret != LineErrReturn.LINEERR_OK)
                    throw new ApplicationException("lineOpen: " + ret.ToString());
            }
            return found;
        }

        // places a call on the open line; returns the request id, < 0 on error
        public int DialNumber(CLine line, string number, ref IntPtr call)
        {
            // A country code of 0 and no call parameters leave both to TAPI defaults. A positive
            // result only means the request was accepted; its completion arrives later, and
            // LineCallbackProc ignores every message except LINE_CALLSTATE.
            return lineMakeCall(line.hLine, out call, number, 0, IntPtr.Zero);
        }

        public void HangUp(IntPtr call)
        {
            // Neither result is checked, so a failing drop still goes on to deallocate the handle.
            lineDrop(call, IntPtr.Zero, 0);
            lineDeallocateCall(call);
        }

        private void LineCallbackProc(IntPtr hDevice, uint dwMessage, IntPtr dwInstance, IntPtr dwParam1, IntPtr dwParam2, IntPtr dwParam3)
        {
            // For LINE_CALLSTATE the device handle is the call handle and dwParam1 holds the new
            // state.
            if (dwMessage != LINE_CALLSTATE) return;
            VBLineCallState state = (VBLineCallState)(int)dwParam1;
            // The caller ID is looked up only for offered calls; every other state reports null.
            // GetCallerID runs synchronously inside the callback.
            string callerID = state == VBLineCallState.CS_OFFERING ? GetCallerID(hDevice) : null;
            if (PhoneEvent != null)
                PhoneEvent(this, new PhoneEventArgs(state, new CCall(hDevice, callerID)));
        }

        // the caller id of LINECALLINFO (dwCallerIDSize at byte 112, dwCallerIDOffset at 116), null if none
        private static string GetCallerID(IntPtr hCall)
        {
            // Starts with 1024 bytes. If TAPI reports a larger dwNeededSize, for example 1300, the
            // loop frees the buffer and retries with exactly 1300 bytes.
            int size = 1024;
            while (true)
            {
                IntPtr lpCallInfo = Marshal.AllocHGlobal(size);
                try
                {
                    // TAPI needs dwTotalSize at offset 0 to know how much of the buffer it may
                    // fill.
                    Marshal.WriteInt32(lpCallInfo, 0, size);
                    if (lineGetCallInfo(hCall, lpCallInfo) != LineErrReturn.LINEERR_OK) return null;
                    int needed = Marshal.ReadInt32(lpCallInfo, 4);
                    if (needed > size) { size = needed; continue; }
                    int idSize = Marshal.ReadInt32(lpCallInfo, 112);
                    if (idSize == 0) return null;
                    // The size is in bytes of UTF-16 text, so 24 bytes read as 12 characters, and
                    // the trailing null is trimmed. The offset is added to the start of the
                    // buffer.
                    return Marshal.PtrToStringUni(new IntPtr(lpCallInfo.ToInt64() + Marshal.ReadInt32(lpCallInfo, 116)), idSize / 2).TrimEnd('\0');
                }
                finally
                {
                    // The finally runs on return and on continue, so each pass frees its buffer
                    // before the next allocation.
                    Marshal.FreeHGlobal(lpCallInfo);
                }
            }
        }

        /// <summary>
        /// Every line is closed, valid or not, before lineShutdown, because the line handles belong
        /// to the application handle. A second Dispose closes the lines again but skips the
        /// shutdown.
        /// </summary>
        public void Dispose()
        {
            foreach (CLine line in m_Lines)
                line.LineClose();
            if (m_hTapi != IntPtr.Zero)
                lineShutdown(m_hTapi);
            m_hTapi = IntPtr.Zero;
            GC.SuppressFinalize(this);
        }
    }
}
