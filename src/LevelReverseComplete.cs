using System;
using System.Runtime.InteropServices;

class LevelReverseComplete {
    public struct localInstanceData {
        public bool active;
    }

    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);
    [DllImport("__Internal", EntryPoint = "sCompleteLevel")]
    static extern UInt32 sCompleteLevel();
    [DllImport("__Internal", EntryPoint = "sReverseActive")]
    static extern bool sReverseActive();

    /// <summary>
    /// Reports the marshaled size of the per-instance state so the caller can allocate it; one bool
    /// here.
    /// </summary>
    static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {
        // Read once at init, so onEnter uses this snapshot even if the reverse state changes
        // later.
        data.active = sReverseActive();
    }

    static void onEnter(ref localInstanceData data, IntPtr entity) {
        if (data.active) {
            // A nonzero pointer from sIsPlayer counts as the entering entity being a player.
            if (sIsPlayer(entity).ToInt64() != 0) {
                sCompleteLevel();
            }
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity) {

    }

    static void onExit(ref localInstanceData data, IntPtr entity) {

    }
}
