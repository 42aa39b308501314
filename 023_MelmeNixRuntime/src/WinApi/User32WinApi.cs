/*
 * Win32 window message identifiers, wait results, PeekMessage flags and queue-status masks, plus
 * P/Invoke declarations for waiting on and pumping the thread message queue.
 * MsgWaitForMultipleObjects can wait on event handles, such as those from
 * Kernel32WinApi.CreateEvent, together with a Qs wake mask. Once input is reported, PeekMessage
 * with PmRemove takes a message, TranslateMessage turns key messages into character messages, and
 * DispatchMessage delivers the message to its window procedure.
 */
namespace MelmeNix.Runtime.WinApi
{
    using System;
    using System.Runtime.InteropServices; // DllImport, Marshal

    internal static class User32WinApi
    {
        /// <summary>
        /// Values must equal the Win32 constants, since a message is identified by MSG.Message.
        /// </summary>
        internal const uint WmClose = 0x0010;
        internal const uint WmQueryEndSession = 0x0011;
        internal const uint WmQuit = 0x0012;
        internal const uint WmNcCreate = 0x0081;
        internal const uint WmNcDestroy = 0x0082;
        internal const uint WmNcCalcSize = 0x0083;
        internal const uint WmNcHitTest = 0x0084;
        internal const uint WmNcPaint = 0x0085;
        internal const uint WmNcActivate = 0x0086;
        internal const uint WmGetDlgCode = 0x0087;
        internal const uint WmSyncPaint = 0x0088;
        internal const uint WmNcMouseMove = 0x00A0;
        internal const uint WmNcLButtonDown = 0x00A1;
        internal const uint WmNcLButtonUp = 0x00A2;
        internal const uint WmNcLButtonDblClk = 0x00A3;
        internal const uint WmNcRButtonDown = 0x00A4;
        internal const uint WmNcRButtonUp = 0x00A5;
        internal const uint WmNcRButtonDblClk = 0x00A6;
        internal const uint WmNcMButtonDown = 0x00A7;
        internal const uint WmNcMButtonUp = 0x00A8;
        internal const uint WmNcMButtonDblClk = 0x00A9;
        internal const uint WmInitDialog = 0x0110;
        internal const uint WmCommand = 0x0111;
        internal const uint WmSysCommand = 0x0112;
        internal const uint WmTimer = 0x0113;
        internal const uint WmHScroll = 0x0114;
        internal const uint WmVScroll = 0x0115;
        internal const uint WmInitNew = 0x0116;
        internal const uint WmInitMenuPopUp = 0x0117;
        internal const uint WmMenuSelect = 0x011F;
        internal const uint WmMenuChar = 0x0120;
        internal const uint WmEnterIdle = 0x0121;
        internal const uint WmMenuRButtonUp = 0x0122;
        internal const uint WmMenuDrag = 0x0123;
        internal const uint WmMenuGetObject = 0x0124;
        internal const uint WmUninitMenuPopUp = 0x0125;
        internal const uint WmMenuCommand = 0x0126;
        /// <summary>
        /// First and Last pairs bound PeekMessage filter ranges: 0x0100 to 0x0108 retrieves only
        /// keyboard messages.
        /// </summary>
        internal const uint WmKeyFirst = 0x0100;
        internal const uint WmKeyDown = 0x0100;
        internal const uint WmKeyUp = 0x0101;
        internal const uint WmChar = 0x0102;
        internal const uint WmDeadChar = 0x0103;
        internal const uint WmSysKeyDown = 0x0104;
        internal const uint WmSysKeyUp = 0x0105;
        internal const uint WmSysChar = 0x0106;
        internal const uint WmSysDeadChar = 0x0107;
        internal const uint WmKeyLast = 0x0108;
        internal const uint WmMouseFirst = 0x0200;
        internal const uint WmMouseMove = 0x0200;
        internal const uint WmLButtonDown = 0x0201;
        internal const uint WmLButtonUp = 0x0202;
        internal const uint WmLButtonDblClk = 0x0203;
        internal const uint WmRButtonDown = 0x0204;
        internal const uint WmRButtonUp = 0x0205;
        internal const uint WmRButtonDblClk = 0x0206;
        internal const uint WmMButtonDown = 0x0207;
        internal const uint WmMButtonUp = 0x0208;
        internal const uint WmMButtonDblClk = 0x0209;
        internal const uint WmMouseLast = 0x020A;

        /// <summary>
        /// MsgWaitForMultipleObjects results: WaitObject0 + i means handle i was signaled,
        /// WaitObject0 + count means queued input matched the wake mask, and WaitTimeout (258)
        /// means the timeout elapsed.
        /// </summary>
        internal const uint StatusWait0 = 0x00000000;
        internal const uint WaitObject0 = StatusWait0 + 0;
        internal const uint WaitTimeout = 258;

        /// <summary>
        /// PmNoRemove leaves the message queued, PmRemove takes it off, and PmNoYield can be ORed
        /// into either.
        /// </summary>
        internal const uint PmNoRemove = 0x0000; // PRQA S 2530
        internal const uint PmRemove = 0x0001;
        internal const uint PmNoYield = 0x0002;

        internal const uint QsKey = 0x0001;
        internal const uint QsMouseMove = 0x0002;
        internal const uint QsMouseButton = 0x0004;
        internal const uint QsPostMessage = 0x0008;
        internal const uint QsTimer = 0x0010;
        internal const uint QsPaint = 0x0020;
        internal const uint QsSendMessage = 0x0040;
        internal const uint QsHotKey = 0x0080;
        internal const uint QsAllPostMessage = 0x0100;
        internal const uint QsRawInput = 0x0400;
        /// <summary>
        /// Worked out: QsMouse = 0x0006, QsInput = 0x0407 and QsAllEvents = 0x04BF, while
        /// QsAllInput adds QsSendMessage to give 0x04FF; QsAllPostMessage is in none of them.
        /// </summary>
        internal const uint QsMouse = (QsMouseMove | QsMouseButton);
        internal const uint QsInput = (QsMouse | QsKey | QsRawInput);
        internal const uint QsAllEvents = (QsInput | QsPostMessage | QsTimer | QsPaint | QsHotKey);
        internal const uint QsAllInput = (QsInput | QsPostMessage | QsTimer | QsPaint | QsHotKey | QsSendMessage);

        [DllImport("user32.dll")]
        public static extern bool WaitMessage();

        /// <summary>
        /// With waitAll false, one signaled handle or matching input ends the wait; a milliseconds
        /// value of uint.MaxValue waits without timeout.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern uint MsgWaitForMultipleObjects(uint count, IntPtr[] handles, [MarshalAs(UnmanagedType.Bool)] bool waitAll, uint milliseconds, uint wakeMask);

        /// <summary>
        /// Returns false when no message in the filter range is waiting; a zero handle matches any
        /// window of the calling thread.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern bool PeekMessage(out MSG message, IntPtr handle, uint messageFilterMin, uint messageFilterMax, uint removeMessage);

        /// <summary>
        /// Call before DispatchMessage so that key presses also yield WmChar messages.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern bool TranslateMessage([In] ref MSG message);

        [DllImport("user32.dll")]
        public static extern IntPtr DispatchMessage([In] ref MSG message);
    }
}
