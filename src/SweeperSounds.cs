/*
 * Drives two native sound instances for a sweeper: a one-shot discharge sound and a laser movement
 * sound. init must run first, because it creates both handles in the caller-held
 * SweeperScriptData. The other methods only pass those handles, with position and forward vectors,
 * to native calls. startLaser plays the movement sound and moveLaser then updates its position and
 * facing. reset, stopAll and destruct each stop both instances.
 */
using System;
using System.Runtime.InteropServices;

partial class SweeperSounds {
	/// <summary>
	/// Per-script state that the caller holds and passes by ref. getDataSize reports its size
	/// through Marshal.SizeOf, so adding or reordering fields changes that reported size.
	/// </summary>
	public struct SweeperScriptData {
		public IntPtr dischargeS;
		public IntPtr moveLaserS;
		public bool dead;
	};

	public struct Sweeper { }
	
	public struct Vec2 {
		public float x, y;
	};

	public struct Vec3 {
		public float x, y, z;
	};

	[DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
	static private extern IntPtr sSoundManagerGenerateSoundInstance(string path);

	/// <summary>
	/// Both Vec3 arguments are marshaled as LPStruct, so the native side receives pointers to
	/// copies of pos and forward.
	/// </summary>
	[DllImport("__Internal", EntryPoint="sSoundInstancePlay")]
	static private extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

	[DllImport("__Internal", EntryPoint="sSoundInstanceSetAttribs")]
	static private extern void sSoundInstanceSetAttribs(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

	[DllImport("__Internal", EntryPoint="sSoundInstanceStop")]
	static private extern void sSoundInstanceStop(IntPtr instanceId);

	[DllImport("__Internal", EntryPoint="sSoundInstanceIsActive")]
	static private extern bool sSoundInstanceIsActive(IntPtr instanceId);

	[DllImport("__Internal", EntryPoint = "sPrintError")]
	static private extern void sPrintError(string error);

	static private int getDataSize() {
		return Marshal.SizeOf(typeof(SweeperScriptData));
	}

	static private void init(ref SweeperScriptData localData) {
		localData.dischargeS = sSoundManagerGenerateSoundInstance("SweeperDischarge.cws");
		localData.moveLaserS = sSoundManagerGenerateSoundInstance("SweeperMovement.cws");
	}

	static private void discharge(ref SweeperScriptData localData, ref Sweeper sweeper, Vec3 pos, Vec3 forward) {
		sSoundInstancePlay(localData.dischargeS, pos, forward);
	}

	/// <summary>
	/// This only moves and turns the movement sound that startLaser has already started. It does
	/// not start playback itself.
	/// </summary>
	static private void moveLaser(ref SweeperScriptData localData, ref Sweeper sweeper, Vec3 pos, Vec3 forward) {
		sSoundInstanceSetAttribs(localData.moveLaserS, pos, forward);
	}

	static private void startLaser(ref SweeperScriptData localData, ref Sweeper sweeper, Vec3 pos, Vec3 forward) {
		sSoundInstancePlay(localData.moveLaserS, pos, forward);
	}

	static private void reset(ref SweeperScriptData localData) {
		stopAll(ref localData);
	}

	static private void stopAll(ref SweeperScriptData localData) {
		sSoundInstanceStop(localData.moveLaserS);
		sSoundInstanceStop(localData.dischargeS);
	}

	static private void destruct(ref SweeperScriptData localData) {
		sSoundInstanceStop(localData.moveLaserS);
		sSoundInstanceStop(localData.dischargeS);
	}
};
