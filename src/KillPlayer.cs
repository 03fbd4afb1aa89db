/*
 * Kills whatever enters when the native sIsPlayer check returns a nonzero pointer for it; init,
 * onStay and onExit do nothing.
 */
using System;
using System.Runtime.InteropServices;

partial class KillPlayer
{
    [DllImport("__Internal", EntryPoint="sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal", EntryPoint = "sKillEntity")]
    static extern void sKillEntity(IntPtr entity);

    public struct localInstanceData { }

    public KillPlayer() {}

    static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {}

    static void onEnter(ref localInstanceData data, IntPtr entity) {
        IntPtr player = sIsPlayer(entity);
        // A zero result means the entity is not a player, so nothing is killed.
        if (player.ToInt64() != 0) {
            // The returned pointer is killed, not the original entity.
            sKillEntity(player);
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity) {}

    static void onExit(ref localInstanceData data, IntPtr entity) {}

    public struct Vec3 {
        public float x, y, z;
    }

}
