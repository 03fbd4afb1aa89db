/*
 * Manages a drone hive's four sound effects through native engine calls. init creates one sound
 * instance per effect file and stores each handle in DroneHiveScriptData. The play and stop calls
 * then reuse those handles, so init must run first. lostSight, spawnDrone and damage each play one
 * instance at the given position and forward vector. reset and destruct stop all four.
 */
using System;
using System.Runtime.InteropServices;

internal partial class DroneHiveSounds {
	[DllImport("__Internal")]
	private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
	[DllImport("__Internal")]
	private static extern void sSoundInstancePlay(IntPtr instanceId, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 pos, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 forward);
	[DllImport("__Internal")]
	private static extern void sSoundInstanceSetAttribs(IntPtr instanceId, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 pos, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 forward);
	[DllImport("__Internal")]
	private static extern void sSoundInstanceStop(IntPtr instanceId);
	[DllImport("__Internal")]
	private static extern bool sSoundInstanceIsActive(IntPtr instanceId);
	[DllImport("__Internal")]
	private static extern void sPrintError(string error);

	/// <summary>
	/// Returns the unmanaged size in bytes of DroneHiveScriptData, which can differ from its
	/// managed size, since bool marshals as four bytes by default.
	/// </summary>
	static int getDataSize() {
		return Marshal.SizeOf(typeof(DroneHiveScriptData));
	}

	public struct DroneHiveScriptData {
		public IntPtr damageS;
		public IntPtr turnOffS;
		public IntPtr spawnDroneS;
		public IntPtr spawnDroneFirstS;
		public bool dead;
	}

	public struct DroneHive { }

	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
	public struct Vec2 {
		public float x;
		public float y;
	}

	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
	public struct Vec3 {
		public float x;
		public float y;
		public float z;
	}


	/// <summary>
	/// Each handle filled here is later used by the play and stop calls.
	/// </summary>
	static void init(ref DroneHiveScriptData localData) {
		localData.turnOffS = sSoundManagerGenerateSoundInstance("DroneHiveLostSight.cws");
		localData.spawnDroneS = sSoundManagerGenerateSoundInstance("DroneHiveSpawn.cws");
		localData.spawnDroneFirstS = sSoundManagerGenerateSoundInstance("DroneHiveSpawnFirst.cws");
		localData.damageS = sSoundManagerGenerateSoundInstance("DroneHiveDamage.cws");
	}

	static void lostSight(ref DroneHiveScriptData localData, ref DroneHive hive, Vec3 pos, Vec3 forward) {
		sSoundInstancePlay(localData.turnOffS, pos, forward);
	}

	static void spawnDrone(ref DroneHiveScriptData localData, ref DroneHive hive, Vec3 pos, Vec3 forward, bool first) {
		// The first spawn uses its own sound; later spawns share the regular one.
		if(first) {
			sSoundInstancePlay(localData.spawnDroneFirstS, pos, forward);
		} else {
			sSoundInstancePlay(localData.spawnDroneS, pos, forward);
		}
	}

	static void damage(ref DroneHiveScriptData localData, ref DroneHive hive, Vec3 pos, Vec3 forward) {
		sSoundInstancePlay(localData.damageS, pos, forward);
	}

	/// <summary>
	/// Only stops playback; the handles stay set, so the same instances can play again after a
	/// reset.
	/// </summary>
	static void reset(ref DroneHiveScriptData localData) {
		stopAll(ref localData);
	}

	static void stopAll(ref DroneHiveScriptData localData) {
		sSoundInstanceStop(localData.spawnDroneS);
		sSoundInstanceStop(localData.spawnDroneFirstS);
		sSoundInstanceStop(localData.turnOffS);
		sSoundInstanceStop(localData.damageS);
	}

	static void destruct(ref DroneHiveScriptData localData) {
		sSoundInstanceStop(localData.spawnDroneS);
		sSoundInstanceStop(localData.spawnDroneFirstS);
		sSoundInstanceStop(localData.turnOffS);
		sSoundInstanceStop(localData.damageS);
	}

}
