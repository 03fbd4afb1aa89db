/*
 * Plays a player gun's sound effects through native sound-manager calls, keeping one
 * sound-instance handle per effect in a PlayerGunScriptData block that each method receives by
 * ref. init must run first to create the ten instances. The charge, fire, impact and recharge
 * handlers then play the right instance at a given position and facing. chargeEnd, stopAll and
 * destruct stop instances without clearing the stored handles.
 */
using System;
using System.Runtime.InteropServices;
internal class PlayerGunSounds
{
	[DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
	[DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In][MarshalAs (UnmanagedType.LPStruct)]Vec3 pos, [In][MarshalAs (UnmanagedType.LPStruct)]Vec3 forward);
	[DllImport("__Internal")]
    private static extern void sSoundInstanceStop(IntPtr instanceId);
	[DllImport("__Internal")]
    private static extern void sSoundInstanceFadeOut(IntPtr instanceId, int time);
	[DllImport("__Internal")]
    private static extern void sSoundInstancePitch(IntPtr instanceId, float rate);
	[DllImport("__Internal")]
    private static extern void sSoundInstanceVolume(IntPtr instanceId, float rate);
	[DllImport("__Internal")]
    private static extern bool sSoundInstanceIsActive(IntPtr instanceId);
	[DllImport("__Internal")]
    private static extern void sPrintError(string error);

	/// <summary>
	/// Per-gun state owned by the caller; it is sized through getDataSize and filled by init.
	/// </summary>
	public struct PlayerGunScriptData
	{
    	public IntPtr chargeLoopS;
    	public IntPtr chargeS;
    	public IntPtr normalFireS;
    	public IntPtr mediumFireS;
    	public IntPtr strongFireS;
    	public IntPtr normalImpactS;
    	public IntPtr mediumImpactS;
    	public IntPtr strongImpactS;
    	public IntPtr rechargeS;
    	public IntPtr rechargeEmptyS;
    	public bool charging;
    	public float chargeFadeout;
	}

	/// <summary>
	/// Unmanaged byte size of PlayerGunScriptData, from ten IntPtr fields, a bool marshalled as a
	/// 4-byte value, and a float. That gives 10*8+4+4 = 88 bytes on a 64-bit process and 10*4+4+4 =
	/// 48 on a 32-bit one.
	/// </summary>
	static int getDataSize()
	{
    	return Marshal.SizeOf(typeof(PlayerGunScriptData));
	}

	/// <summary>
	/// Until this runs, every handle is IntPtr.Zero, so call it before any play or stop method.
	/// </summary>
	static void init(ref PlayerGunScriptData localData)
	{
    	localData.chargeLoopS = sSoundManagerGenerateSoundInstance("sounds\\playerGunChargeLoop.cws");
    	localData.chargeS = sSoundManagerGenerateSoundInstance("sounds\\playerGunCharge.cws");
    	localData.normalFireS = sSoundManagerGenerateSoundInstance("sounds\\playerGunFire.cws");
    	localData.mediumFireS = sSoundManagerGenerateSoundInstance("sounds\\playerGunFireM.cws");
    	localData.strongFireS = sSoundManagerGenerateSoundInstance("sounds\\playerGunFireS.cws");
    	localData.normalImpactS = sSoundManagerGenerateSoundInstance("sounds\\playerGunExplode.cws");
    	localData.mediumImpactS = sSoundManagerGenerateSoundInstance("sounds\\playerGunExplodeM.cws");
    	localData.strongImpactS = sSoundManagerGenerateSoundInstance("sounds\\playerGunExplodeS.cws");
    	localData.rechargeS = sSoundManagerGenerateSoundInstance("sounds\\playerGunRecharge.cws");
    	localData.rechargeEmptyS = sSoundManagerGenerateSoundInstance("sounds\\playerGunRechargeEmpty.cws");
    	localData.charging = false;
    	localData.chargeFadeout = 1.0f;
    	// Only the looping charge sound gets a set volume, a quarter of the rate passed to the
    	// native volume call.
    	sSoundInstanceVolume(localData.chargeLoopS, 0.25f);
	}

	/// <summary>
	/// Plays the one-shot charge-up sound.
	/// </summary>
	static void charge(ref PlayerGunScriptData localData, float chargeLevel, Vec3 pos, Vec3 forward)
	{
    	sSoundInstancePlay(localData.chargeS, pos, forward);
	}

	/// <summary>
	/// Switches to the looping sound once the charge is full.
	/// </summary>
	static void chargeMax(ref PlayerGunScriptData localData, float chargeLevel, Vec3 pos, Vec3 forward)
	{
    	sSoundInstancePlay(localData.chargeLoopS, pos, forward);
	}

	/// <summary>
	/// Stops both charge sounds, so it works whether the charge ended before or after reaching
	/// maximum.
	/// </summary>
	static void chargeEnd(ref PlayerGunScriptData localData)
	{
    	sSoundInstanceStop(localData.chargeLoopS);
    	sSoundInstanceStop(localData.chargeS);
	}

	static void recharge(ref PlayerGunScriptData localData, int ammoLeft, Vec3 pos, Vec3 forward)
	{
   	 	// Any positive count plays the normal recharge, for example 3 gives rechargeS; 0 or a
   	 	// negative count gives the empty-clip sound.
   	 	if (ammoLeft > 0)
    	{
        	sSoundInstancePlay(localData.rechargeS, pos, forward);
    	}
    	else
    	{
        	sSoundInstancePlay(localData.rechargeEmptyS, pos, forward);
    	}
	}

	static void fire(ref PlayerGunScriptData localData, int bulletIndex, Vec3 pos, Vec3 forward)
	{
    	// Indices 0, 1 and 2 pick normal, medium and strong shots; any other index plays nothing.
    	switch (bulletIndex)
    	{
        	case 0:
            	sSoundInstancePlay(localData.normalFireS, pos, forward);
            	break;
        	case 1:
            	sSoundInstancePlay(localData.mediumFireS, pos, forward);
            	break;
        	case 2:
            	sSoundInstancePlay(localData.strongFireS, pos, forward);
            	break;
    	}

    	// Runs for every index, including ones that played no sound.
    	localData.charging = false;
	}

	static void impact(ref PlayerGunScriptData localData, byte bulletIndex, Vec3 pos, Vec3 forward)
	{
    	// Same 0/1/2 mapping as fire, on a byte index; other values are silent and nothing in the
    	// state changes.
    	switch (bulletIndex)
    	{
        	case 0:
            	sSoundInstancePlay(localData.normalImpactS, pos, forward);
            	break;
        	case 1:
            	sSoundInstancePlay(localData.mediumImpactS, pos, forward);
            	break;
        	case 2:
            	sSoundInstancePlay(localData.strongImpactS, pos, forward);
            	break;
    	}
	}

	/// <summary>
	/// Stops all ten instances but keeps their handles, so later play calls can reuse them.
	/// </summary>
	static void stopAll(ref PlayerGunScriptData localData)
	{
    	sSoundInstanceStop(localData.chargeLoopS);
    	sSoundInstanceStop(localData.chargeS);
    	sSoundInstanceStop(localData.normalFireS);
    	sSoundInstanceStop(localData.mediumFireS);
    	sSoundInstanceStop(localData.strongFireS);
    	sSoundInstanceStop(localData.normalImpactS);
    	sSoundInstanceStop(localData.mediumImpactS);
    	sSoundInstanceStop(localData.strongImpactS);
    	sSoundInstanceStop(localData.rechargeS);
    	sSoundInstanceStop(localData.rechargeEmptyS);
	}

	static void destruct(ref PlayerGunScriptData localData)
	{
    	sSoundInstanceStop(localData.chargeLoopS);
    	sSoundInstanceStop(localData.chargeS);
    	sSoundInstanceStop(localData.normalFireS);
    	sSoundInstanceStop(localData.mediumFireS);
    	sSoundInstanceStop(localData.strongFireS);
    	sSoundInstanceStop(localData.normalImpactS);
    	sSoundInstanceStop(localData.mediumImpactS);
    	sSoundInstanceStop(localData.strongImpactS);
    	sSoundInstanceStop(localData.rechargeS);
    	sSoundInstanceStop(localData.rechargeEmptyS);
	}

    public struct Vec2
    {
        public float x;
        public float y;
    }

    /// <summary>
    /// Three floats in declared order, 12 bytes when marshalled.
    /// </summary>
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }
}
