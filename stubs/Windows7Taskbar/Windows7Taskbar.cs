// Plain stand-in for the vendor's QuataRo.Controls.Windows7Taskbar helper. The original drives the Windows 7
// taskbar button (ITaskbarList3) and sends window messages; neither exists under Mono/X11, so this keeps the
// progress state and value set for each window handle and the last message sent to each handle.
using System;
using System.Collections.Generic;

namespace QuataRo.Controls
{
    /// <summary>Taskbar button progress states (TBPF_* values).</summary>
    public enum TaskbarProgressState
    {
        None = 0,
        Indeterminate = 1,
        Normal = 2,
        Error = 4,
        Paused = 8
    }

    /// <summary>Progress bar colour states (PBST_* values sent with PBM_SETSTATE).</summary>
    public enum ProgressIndicatorMode
    {
        Normal = 1,
        Error = 2,
        Paused = 3
    }

    public static class Windows7Taskbar
    {
        private static readonly Dictionary<IntPtr, TaskbarProgressState> states = new Dictionary<IntPtr, TaskbarProgressState>();
        private static readonly Dictionary<IntPtr, KeyValuePair<ulong, ulong>> values = new Dictionary<IntPtr, KeyValuePair<ulong, ulong>>();
        private static readonly Dictionary<IntPtr, int[]> messages = new Dictionary<IntPtr, int[]>();

        public static void SetProgressState(IntPtr hwnd, TaskbarProgressState state)
        {
            lock (states) states[hwnd] = state;
        }

        public static void SetProgressValue(IntPtr hwnd, ulong current, ulong maximum)
        {
            lock (values) values[hwnd] = new KeyValuePair<ulong, ulong>(current, maximum);
        }

        /// <summary>Window message to a control (e.g. PBM_SETSTATE = 0x410); recorded, returns 0.</summary>
        public static int SendMessage(IntPtr hwnd, int message, int wParam, int lParam)
        {
            lock (messages) messages[hwnd] = new[] { message, wParam, lParam };
            return 0;
        }
    }
}
