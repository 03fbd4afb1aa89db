/*
 * Ends the level when the player enters, but only once the game key hashed from "GatesComplete"
 * exists; init caches that hash in the per-instance data for onEnter to read.
 */
using System.Runtime.InteropServices;

using System;

class GatesComplete
{
	[DllImport("__Internal")]
	private static extern IntPtr sIsPlayer(IntPtr player);

	[DllImport("__Internal")]
	private static extern uint sCompleteLevel();

	[DllImport("__Internal")]
	private static extern uint sHashString(string str);

	[DllImport("__Internal")]
	private static extern bool sGameKeyExists(uint textKey);

	public struct localInstanceData
	{
		//#### Local data that we want to save and get back later.
		public uint hGatesComplete;
	}

	private static int getDataSize()
	{
		return Marshal.SizeOf(typeof(localInstanceData));
	}

	private static void init(ref localInstanceData data)
	{
		// Hashed once here, so onEnter must run after init or it checks a zeroed key.
		data.hGatesComplete = sHashString("GatesComplete");
	}

	private static void onEnter(ref localInstanceData data, IntPtr entity)
	{
		// A non-zero pointer from sIsPlayer means the entity is the player.
		if(sIsPlayer(entity).ToInt64() != 0) {
			if(sGameKeyExists(data.hGatesComplete)) {
				sCompleteLevel();
			}
		}
	}

	/// <summary>
	/// Staying and leaving have no effect.
	/// </summary>
	private static void onStay(ref localInstanceData data, IntPtr entity)
	{
	}

	private static void onExit(ref localInstanceData data, IntPtr entity)
	{
	}
}
