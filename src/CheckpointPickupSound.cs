/*
 * Keeps one native sound instance for a checkpoint pickup in a small data struct. init asks the
 * native sound manager for an instance from a sound file path and stores its handle. pickedUp
 * plays that instance at a position and facing, and stopAll and destruct stop it. Because each of
 * those methods reads the stored handle, init has to run first.
 */
using System;
using System.Runtime.InteropServices;

internal class CheckpointPickupSound 
{
    /// <summary>
    /// Holds only the native handle of the pickup sound; getDataSize measures this struct.
    /// </summary>
    public struct LifePackScriptData
    {
        public IntPtr pickupS;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct Vec2
    {
        public float x;
        public float y;
    }

    /// <summary>
    /// Sequential layout keeps the fields in the order x, y, z, which is the order the native side
    /// reads them.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }
    [DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    
    /// <summary>
    /// Both vectors are passed as pointers to Vec3 structs and are sent in one direction only.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, 
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    
    [DllImport("__Internal", EntryPoint = "sSoundInstanceStop")]
    private static extern void sSoundInstanceStop(IntPtr instanceId);


    [DllImport("__Internal", EntryPoint = "sSoundInstanceFadeOut")]
    private static extern void sSoundInstanceFadeOut(IntPtr instanceId, int time);

    
    [DllImport("__Internal", EntryPoint = "sSoundInstanceIsActive")]
    private static extern bool sSoundInstanceIsActive(IntPtr instanceId);


    [DllImport("__Internal", EntryPoint = "sPrintError")]
    private static extern void sPrintError(string error);


    [DllImport("__Internal", EntryPoint = "sSoundInstancePitch")]
    private static extern void sSoundInstancePitch(IntPtr instanceId, float rate);

    [DllImport("__Internal", EntryPoint = "sSoundInstanceVolume")]
    private static extern void sSoundInstanceVolume(IntPtr instanceId, float rate);


    /// <summary>
    /// Marshal.SizeOf gives the unmanaged size; with one IntPtr field this is the pointer size, for
    /// example 8 bytes in a 64-bit process.
    /// </summary>
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(LifePackScriptData));
    }
    private static void init(ref LifePackScriptData localData)
    {
        localData.pickupS = sSoundManagerGenerateSoundInstance("sounds\\checkpointPickup.cws");
    }

    /// <summary>
    /// Plays without first checking whether the instance is already active.
    /// </summary>
    private static void pickedUp(ref LifePackScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.pickupS, pos, forward);
    }

    
    private static void stopAll(ref LifePackScriptData localData)
    {
        sSoundInstanceStop(localData.pickupS);
    }

    /// <summary>
    /// Stops the sound in the same way stopAll does.
    /// </summary>
    private static void destruct(ref LifePackScriptData localData)
    {
        sSoundInstanceStop(localData.pickupS);
    }
}
