/*
 * Manages the sounds of one jumping enemy through engine functions imported from the host process.
 * getDataSize reports how large the JumperScriptData block is, and init fills that block with nine
 * sound instance handles, one per sound file. Each event method then plays, repositions or stops
 * the handles for one action, and some also stop a related sound. Because the handles are set only
 * in init, init has to run before any of the other methods.
 */
using System;
using System.Runtime.InteropServices;

partial class JumperSounds
{
    [StructLayout(LayoutKind.Sequential)]
    public struct Vec2
    {
        public float x;
        public float y;
    }
    /// <summary>
    /// Sequential layout keeps x, y and z as three consecutive floats, which is the shape the
    /// imports below receive.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }
    /// <summary>
    /// Sequential layout keeps the fields in the declared order; impact reads only pos and forward
    /// from it.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct CollisionData
    {
        public Vec3 contactPos;
        public Vec3 pos;
        public Vec3 forward;
        public Vec3 normalForce;
        public float mass;
        public float acceleration;
        public bool OtherHandlesSound;
        public UInt16 materialIndex;
        public UInt16 materialIndexOther;
    };

    // Struct representing data used within the script
    [StructLayout(LayoutKind.Sequential)]
    public struct JumperScriptData
    {
        /// <summary>
        /// Each field holds a handle from sSoundManagerGenerateSoundInstance, assigned once in init
        /// and reused by every event method.
        /// </summary>
        public IntPtr jumpS;
        public IntPtr dischargeS;
        public IntPtr damageS;
        public IntPtr impactS;
        public IntPtr deathS;
        public IntPtr jumpDownS;
        public IntPtr landedS;
        public IntPtr idleS;
        public IntPtr rechargedS;
    };

    /// <summary>
    /// Has no fields; the event methods take it by ref but never read it.
    /// </summary>
    public struct Jumper { }

    //foreign functions that link to the engine

    [DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    /// <summary>
    /// LPStruct passes each Vec3 as a pointer instead of as a value, and In marks both vectors as
    /// input only.
    /// </summary>
    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sSoundInstanceSetAttribs(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    
    [DllImport("__Internal")]
    private static extern void sSoundInstanceStop(IntPtr instanceId);

    [DllImport("__Internal")]
    private static extern void sPrintError(string error);

    [DllImport("__Internal")]
    private static extern bool sSoundInstanceIsActive(IntPtr instanceId);

    [DllImport("__Internal")]
    private static extern void sSoundInstancePitch(IntPtr instanceId, float rate);

    [DllImport("__Internal")]
    private static extern void sSoundInstanceVolume(IntPtr instanceId, float rate);

    /// <summary>
    /// Marshal.SizeOf of nine sequential IntPtr fields gives 9 × 8 = 72 bytes in a 64-bit process
    /// and 9 × 4 = 36 in a 32-bit one.
    /// </summary>
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(JumperScriptData));
    }

    /// <summary>
    /// Creates one instance per sound file and stores its handle; each doubled backslash in the
    /// literals is one path separator.
    /// </summary>
    private static void init(ref JumperScriptData localData)
    {
		localData.jumpS = sSoundManagerGenerateSoundInstance("sounds\\jumperJump.cws");
		localData.jumpDownS = sSoundManagerGenerateSoundInstance("sounds\\jumperJumpDown.cws");
		localData.dischargeS = sSoundManagerGenerateSoundInstance("sounds\\jumperDischarge.cws");
		localData.damageS = sSoundManagerGenerateSoundInstance("sounds\\jumperDamage.cws");
		localData.deathS = sSoundManagerGenerateSoundInstance("sounds\\jumperDeath.cws");
		localData.impactS = sSoundManagerGenerateSoundInstance("sounds\\enemyPhysicsImpact.cws");
        localData.landedS = sSoundManagerGenerateSoundInstance("sounds\\jumperLand.cws");
        localData.idleS = sSoundManagerGenerateSoundInstance("sounds\\jumperIdle.cws");
        localData.rechargedS = sSoundManagerGenerateSoundInstance("sounds\\jumperRecharge.cws");
    }

    private static void discharge(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.dischargeS, pos, forward);
    }

    private static void damage(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    /// <summary>
    /// Plays the same damage sound as damage but needs no Jumper, so it can be called without one.
    /// </summary>
    private static void deadDamage(ref JumperScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    /// <summary>
    /// Places the sound at data.pos, not at contactPos.
    /// </summary>
    private static void impact(ref JumperScriptData localData, ref CollisionData data)
    {
		sSoundInstancePlay(localData.impactS, data.pos, data.forward);
    }

    /// <summary>
    /// Only updates the position and direction of the death instance and does not restart it, so a
    /// death sound that is already playing moves with the body.
    /// </summary>
    private static void updateDeath(ref JumperScriptData localData, Vec3 pos, Vec3 forward)
	{
        sSoundInstanceSetAttribs(localData.deathS, pos, forward);
    }
    
    /// <summary>
    /// Stops the jump-down and idle sounds so they do not go on under the death sound.
    /// </summary>
    private static void death(ref JumperScriptData localData, Vec3 pos, Vec3 forward)
    {
		sSoundInstancePlay(localData.deathS, pos, forward);
		sSoundInstanceStop(localData.jumpDownS);
		sSoundInstanceStop(localData.idleS);
    }
    
    /// <summary>
    /// Stops the recharged sound so a jump cuts it off.
    /// </summary>
    private static void jump(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
		sSoundInstancePlay(localData.jumpS, pos, forward);
		sSoundInstanceStop(localData.rechargedS);
    }

	/// <summary>
	/// Stops the jump sound so the two jump phases do not overlap.
	/// </summary>
	private static void jumpDown(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
		sSoundInstancePlay(localData.jumpDownS, pos, forward);
		sSoundInstanceStop(localData.jumpS);
    }

    private static void landed(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
		sSoundInstancePlay(localData.landedS, pos, forward);
    }

	private static void recharged(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
	{
		sSoundInstancePlay(localData.rechargedS, pos, forward);
    }

    /// <summary>
    /// Starts the idle instance; endIdle or death stops it.
    /// </summary>
    private static void startIdle(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
		sSoundInstancePlay(localData.idleS, pos, forward);
	}
	
    private static void endIdle(ref JumperScriptData localData, ref Jumper jumper, Vec3 pos, Vec3 forward)
    {
		sSoundInstanceStop(localData.idleS);
    }
    
    /// <summary>
    /// Stops all nine handles without releasing them, so a later event can play them again.
    /// </summary>
    private static void stopAll(ref JumperScriptData localData)
    {
		sSoundInstanceStop(localData.jumpS);
		sSoundInstanceStop(localData.dischargeS);
		sSoundInstanceStop(localData.damageS);
		sSoundInstanceStop(localData.impactS);
		sSoundInstanceStop(localData.deathS);
		sSoundInstanceStop(localData.jumpDownS);
		sSoundInstanceStop(localData.landedS);
		sSoundInstanceStop(localData.idleS);
		sSoundInstanceStop(localData.rechargedS);
    }

    /// <summary>
    /// Stops the same nine handles in the same order as stopAll.
    /// </summary>
    private static void destruct(ref JumperScriptData localData)
    {
		sSoundInstanceStop(localData.jumpS);
		sSoundInstanceStop(localData.dischargeS);
		sSoundInstanceStop(localData.damageS);
		sSoundInstanceStop(localData.impactS);
		sSoundInstanceStop(localData.deathS);
		sSoundInstanceStop(localData.jumpDownS);
		sSoundInstanceStop(localData.landedS);
		sSoundInstanceStop(localData.idleS);
		sSoundInstanceStop(localData.rechargedS);
    }
}
