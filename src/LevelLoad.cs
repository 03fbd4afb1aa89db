/*
 * Calls a native function to advance the level when a player entity enters; the instance data is
 * empty, so init and exit do nothing.
 */
using System;
using System.Runtime.InteropServices;

partial class LevelLoad
{
    [DllImport ("__Internal")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport ("__Internal")]
    static extern UInt32 sNextLevel();

    public struct localInstanceData { }



    static int getDataSize() {
	return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {
    }

    static void onEnter(ref localInstanceData data, IntPtr entity) {
	// Any nonzero pointer returned by sIsPlayer marks the player.
	if (sIsPlayer(entity).ToInt64() != 0) {
	    sNextLevel();
	}
    }

    static void onExit(ref localInstanceData data, IntPtr entity) {
    }
}
