/*
 * Plays and stops two native sound instances for a goalkeeper: an idle sound and a shield-out
 * sound. Their handles live in a LifePackScriptData struct that is passed by reference into every
 * method. init must fill both handles before idle, shieldOut, stopAll or destruct use them. The
 * play calls place the sound at the given position and facing.
 */
using System;
using System.Runtime.InteropServices;

class GoalkeeperSounds
{
    public struct LifePackScriptData
    {
        public IntPtr idleS;
        public IntPtr shieldOutS;
    }
    
    // Native imports
    [DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
    
    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sSoundInstanceStop(IntPtr instanceId);
    
    [DllImport("__Internal")]
    private static extern void sSoundInstanceFadeOut(IntPtr instanceId, int time);

    [DllImport("__Internal")]
    private static extern bool sSoundInstanceIsActive(IntPtr instanceId);

    [DllImport("__Internal")]
    private static extern void sPrintError(string error);

    [DllImport("__Internal")]
    private static extern void sSoundInstancePitch(IntPtr instanceId, float rate);
    
    [DllImport("__Internal")]
    private static extern void sSoundInstanceVolume(IntPtr instanceId, float rate);
    
    // Vectors
    public struct Vec2
    {
        public float x;
        public float y;
    }
    
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }
    
    /// <summary>
    /// Gives the unmanaged byte size of LifePackScriptData, which holds two pointer-sized handles.
    /// On a 64-bit process that is 2 × 8 = 16 bytes.
    /// </summary>
    private static int getDataSize() 
    {
        return Marshal.SizeOf(typeof(LifePackScriptData));
    }

    /// <summary>
    /// Overwrites both handles with new instances without stopping any earlier ones held in the
    /// struct.
    /// </summary>
    private static void init(ref LifePackScriptData localData)
    {
        localData.idleS = sSoundManagerGenerateSoundInstance("sounds\\goalkeeperIdle.cws");
        localData.shieldOutS = sSoundManagerGenerateSoundInstance("sounds\\goalkeeperShieldOut.cws");
    }

    private static void idle(ref LifePackScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.idleS, pos, forward);
    }
    
    private static void shieldOut(ref LifePackScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.shieldOutS, pos, forward);
    }
    
    private static void stopAll(ref LifePackScriptData localData)
    {
        sSoundInstanceStop(localData.shieldOutS);
        sSoundInstanceStop(localData.idleS);
    }

    /// <summary>
    /// Does the same as stopAll: it only stops the two instances.
    /// </summary>
    private static void destruct(ref LifePackScriptData localData)
    {
        sSoundInstanceStop(localData.shieldOutS);
        sSoundInstanceStop(localData.idleS);
    }
}
