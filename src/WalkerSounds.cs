/*
 * Plays a walker enemy's sound effects through native sound-manager calls. init creates seven
 * sound-instance handles and stores them in a WalkerScriptData, and it must run before any other
 * method here so those handles are set. The event methods play one of those handles at the
 * position and facing they are given. patrol plays the footstep sound on a 0.5 second timer with a
 * random pitch and volume. stopAll and destruct stop all seven handles.
 */
using System;
using System.Runtime.InteropServices;

partial class WalkerSounds
{
    /// <summary>
    /// One shared generator for the footstep pitch and volume jitter of every walker.
    /// </summary>
    private static Random rnd = new Random();


    [DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
    static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    /// <summary>
    /// The In and LPStruct marshaling passes each Vec3 to native code by pointer, and nothing
    /// written there is copied back.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
    static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal", EntryPoint = "sSoundInstanceSetAttribs")]
    static extern void sSoundInstanceSetAttribs(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal", EntryPoint = "sSoundInstanceStop")]
    static extern void sSoundInstanceStop(IntPtr instanceId);

    //Debug

    [DllImport("__Internal", EntryPoint = "sPrintError")]
    static extern void sPrintError(string error);


    [DllImport("__Internal", EntryPoint = "sSoundInstanceIsActive")]
    static extern bool sSoundInstanceIsActive(IntPtr instanceId);

    [DllImport("__Internal", EntryPoint = "sSoundInstancePitch")]
    static extern void sSoundInstancePitch(IntPtr instanceId, float rate);

    [DllImport("__Internal", EntryPoint = "sSoundInstanceVolume")]
    static extern void sSoundInstanceVolume(IntPtr instanceId, float rate);

    [StructLayout(LayoutKind.Sequential)]
    public struct Vec2
    {
        public float x;
        public float y;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }

    /// <summary>
    /// Sequential layout keeps the seven handles in declared order. Adding, removing or reordering
    /// a field changes the size that getDataSize reports.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct WalkerScriptData
    {

        public IntPtr walkS;
        public IntPtr dischargeS;
        public IntPtr stunStartS;
        public IntPtr awakenS;
        public IntPtr damageS;
        public IntPtr reflectS;
        public IntPtr deadS;

    }

    public struct Walker { }

    static int getDataSize()
    {
        // Marshal.SizeOf gives the unmanaged size, which is seven pointers. That is 56 bytes in a
        // 64-bit process and 28 in a 32-bit one.
        return Marshal.SizeOf(typeof(WalkerScriptData));
    }

    static void init(ref WalkerScriptData localData)
    {

        localData.walkS = sSoundManagerGenerateSoundInstance("sounds\\walkerPatrol.cws");
        localData.dischargeS = sSoundManagerGenerateSoundInstance("sounds\\walkerDischarge.cws");
        localData.stunStartS = sSoundManagerGenerateSoundInstance("sounds\\walkerStunStart.cws");
        localData.awakenS = sSoundManagerGenerateSoundInstance("sounds\\walkerAwaken.cws");
        localData.damageS = sSoundManagerGenerateSoundInstance("sounds\\walkerDamage.cws");
        localData.reflectS = sSoundManagerGenerateSoundInstance("sounds\\droneReflect.cws");
        localData.deadS = sSoundManagerGenerateSoundInstance("sounds\\walkerDead.cws");
    }

    /// <summary>
    /// The caller owns time and passes it by ref. Once it exceeds 0.5, the loop takes off whole 0.5
    /// steps and keeps the remainder, so at most one step sound plays per call. For example, 1.2
    /// becomes 0.7 and then 0.2, with one play. A value of exactly 0.5 does not trigger.
    /// </summary>
    static void patrol(ref WalkerScriptData localData, ref Walker walker, Vec3 pos, Vec3 forward, ref float time)
    {

        if (time > 0.5f)
        {
            do { time -= 0.5f; } while (time > 0.5f);
            sSoundInstancePlay(localData.walkS, pos, forward);
            // rnd.Next(0, 10) returns 0 to 9. That gives a pitch from 0.8 to 0.98 in 0.02 steps
            // and a volume from 0.8 to 1.16 in 0.04 steps, both set right after the play call.
            sSoundInstancePitch(localData.walkS, (rnd.Next(0, 10) * 0.02f) + 0.8f);
            sSoundInstanceVolume(localData.walkS, (rnd.Next(0, 10) * 0.04f) + 0.8f);
        }



    }

    static void discharge(ref WalkerScriptData localData, ref Walker walker, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.dischargeS, pos, forward);
    }

    static void damage(ref WalkerScriptData localData, ref Walker walker, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    static void stunStart(ref WalkerScriptData localData, ref Walker walker, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.stunStartS, pos, forward);
    }

    static void awaken(ref WalkerScriptData localData, ref Walker walker, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.awakenS, pos, forward);
    }

    static void reflect(ref WalkerScriptData localData, ref Walker walker, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.reflectS, pos, forward);
    }

    static void deadDamage(ref WalkerScriptData localData, Vec3 pos, Vec3 forward)
    {
    }

    static void updateDeath(ref WalkerScriptData localData, Vec3 pos, Vec3 forward)
    {
        // This updates the position and facing of the death sound without restarting it, so the
        // sound follows a moving walker.
        sSoundInstanceSetAttribs(localData.deadS, pos, forward);
    }

    static void death(ref WalkerScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.deadS, pos, forward);
    }
    /// <summary>
    /// This stops all seven instances but keeps their handles, so the sounds can be played again
    /// later.
    /// </summary>
    static void stopAll(ref WalkerScriptData localData)
    {
        sSoundInstanceStop(localData.walkS);
        sSoundInstanceStop(localData.dischargeS);
        sSoundInstanceStop(localData.stunStartS);
        sSoundInstanceStop(localData.awakenS);
        sSoundInstanceStop(localData.damageS);
        sSoundInstanceStop(localData.reflectS);
        sSoundInstanceStop(localData.deadS);
    }
    /// <summary>
    /// This stops the same seven instances as stopAll and leaves the handle values in localData as
    /// they are.
    /// </summary>
    static void destruct(ref WalkerScriptData localData)
    {

        sSoundInstanceStop(localData.walkS);
        sSoundInstanceStop(localData.dischargeS);
        sSoundInstanceStop(localData.stunStartS);
        sSoundInstanceStop(localData.awakenS);
        sSoundInstanceStop(localData.damageS);
        sSoundInstanceStop(localData.reflectS);
        sSoundInstanceStop(localData.deadS);

    }

}
