/*
 * Plays a life pack's drop and pickup sounds through native sound functions in the host process.
 * init creates two sound instances and stores their handles in a LifePackScriptData that the
 * caller owns and passes by ref to every later call. dropLife and pickupLife each play one handle
 * at a position and facing, while stopAll and destruct stop both. init must run first, because the
 * other methods use the handles it stores.
 */
using System;
using System.Runtime.InteropServices;

class LifePackSound {
	/// <summary>
	/// "__Internal" makes the runtime look up these entry points in the running executable rather
	/// than in a separate library.
	/// </summary>
	[DllImport ("__Internal", EntryPoint="sSoundManagerGenerateSoundInstance")]
	private extern static IntPtr sSoundManagerGenerateSoundInstance(String path);
	[DllImport ("__Internal", EntryPoint="sSoundInstancePlay")]
	private extern static void sSoundInstancePlay(IntPtr instanceId, 
		[In][MarshalAs(UnmanagedType.LPStruct)]Vec3 pos,
		[In][MarshalAs(UnmanagedType.LPStruct)]Vec3 forward);
	[DllImport ("__Internal", EntryPoint="sSoundInstanceStop")]
	private extern static void sSoundInstanceStop(IntPtr instanceId);
	[DllImport ("__Internal", EntryPoint="sSoundInstanceFadeOut")]
	private extern static void sSoundInstanceFadeOut(IntPtr instanceId, int time);
	[DllImport ("__Internal", EntryPoint="sSoundInstanceIsActive")]
	private extern static bool sSoundInstanceIsActive(IntPtr instanceId);
	[DllImport ("__Internal", EntryPoint="sPrintError")]
	private extern static void sPrintError(String error);
	[DllImport ("__Internal", EntryPoint="sSoundInstancePitch")]
	private extern static void sSoundInstancePitch(IntPtr instanceId, float rate);
	[DllImport ("__Internal", EntryPoint="sSoundInstanceVolume")]
	private extern static void sSoundInstanceVolume(IntPtr instanceId, float rate);
	/// <summary>
	/// Holds the two native sound handles for one life pack.
	/// </summary>
	public struct LifePackScriptData{
		public IntPtr dropS; 
		public IntPtr pickupS;
	}
	
	public struct Vec2 {
		public float x; public float y;
	}
	
	public struct Vec3 {
		public float x; public float y; public float z;
	}

	/// <summary>
	/// Gives the struct's unmanaged size, for example 16 bytes in a 64-bit process (two 8-byte
	/// pointers).
	/// </summary>
	private static int getDataSize() {
		return Marshal.SizeOf (typeof(LifePackScriptData));
	}
	
	private static void init (ref LifePackScriptData localData) {
		localData.dropS = sSoundManagerGenerateSoundInstance("sounds\\lifePackDrop.cws");
		localData.pickupS = sSoundManagerGenerateSoundInstance("sounds\\lifePackPickup.cws");
	}
	
	
	private static void dropLife(ref LifePackScriptData localData, 
			 Vec3 pos, 
			 Vec3 forward) {
		
		sSoundInstancePlay(localData.dropS,pos,forward);
	}
	private static void pickupLife(ref LifePackScriptData localData, 
			 Vec3 pos, 
			 Vec3 forward) {
		sSoundInstancePlay(localData.pickupS,pos,forward);
	}
	private static void stopAll (ref LifePackScriptData localData) {
		
		sSoundInstanceStop(localData.pickupS);
		sSoundInstanceStop(localData.dropS);
	}
	
	private static void destruct(ref LifePackScriptData localData) {
		sSoundInstanceStop(localData.pickupS);
		sSoundInstanceStop(localData.dropS);
	}
}
