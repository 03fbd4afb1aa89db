/*
 * Gives a lobber three positioned sounds (fire, discharge, damage) through native sound-manager
 * calls, keeping their instance pointers in a per-lobber LobberScriptData block. init must run
 * first to create the three instances. discharge, fire and damage each play one instance at a
 * given position and facing. reset and destruct stop all three. The Lobber argument is passed in
 * but never read.
 */
using System;
using System.Runtime.InteropServices;

partial class LobberSounds
{
    #region Data Structures

    public struct Vec3
    {
        public float x, y, z;
    };

    public struct Vec2
    {
        public float x, y;
    };

    /// <summary>
    /// Per-lobber state holding the three sound instance pointers; the dead flag is not read or
    /// written here.
    /// </summary>
    public struct LobberScriptData
    {
        public IntPtr damageS;
        public IntPtr fireS;
        public IntPtr dischargeS;

        public bool dead;
    };

    public struct Lobber { }

    #endregion

    [DllImport("__Internal")]
    static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
    /// <summary>
    /// LPStruct makes pos and forward reach native code as pointers to Vec3 rather than as values.
    /// </summary>
    [DllImport("__Internal")]
    static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    [DllImport("__Internal")]
    static extern void sSoundInstanceSetAttribs(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    [DllImport("__Internal")]
    static extern void sSoundInstanceStop(IntPtr instanceId);
    [DllImport("__Internal")]
    static extern bool sSoundInstanceIsActive(IntPtr instanceId);
    [DllImport("__Internal")]
    static extern void sPrintError(string error);

    #region Class Functions

    /// <summary>
    /// Uses marshalling rules, so adding or reordering fields in LobberScriptData changes the
    /// reported size.
    /// </summary>
    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(LobberScriptData));
    }

    /// <summary>
    /// Must run before any play or stop call, since every other method uses these three pointers.
    /// </summary>
    static void init(ref LobberScriptData localData)
    {
        localData.fireS = sSoundManagerGenerateSoundInstance("LobberFire.cws");
        localData.dischargeS = sSoundManagerGenerateSoundInstance("LobberDischarge.cws");
        localData.damageS = sSoundManagerGenerateSoundInstance("LobberDamage.cws");
    }

    static void discharge(ref LobberScriptData localData, ref Lobber lobber, Vec3 pos, Vec3 forward)
    {   
        sSoundInstancePlay(localData.dischargeS, pos, forward);
    }

    static void fire(ref LobberScriptData localData, ref Lobber lobber, Vec3 pos, Vec3 forward)
    {   
        sSoundInstancePlay(localData.fireS, pos, forward);
    }

    static void damage(ref LobberScriptData localData, ref Lobber lobber, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    /// <summary>
    /// Only stops the sounds; the instances are kept, so they can be played again.
    /// </summary>
    static void reset(ref LobberScriptData localData)
    {
        stopAll(ref localData);
    }

    static void stopAll(ref LobberScriptData localData)
    {
        sSoundInstanceStop(localData.fireS);
        sSoundInstanceStop(localData.dischargeS);
        sSoundInstanceStop(localData.damageS);
    }

    /// <summary>
    /// Does the same stops as stopAll; the instance pointers are left as they are.
    /// </summary>
    static void destruct(ref LobberScriptData localData)
    {
        sSoundInstanceStop(localData.fireS);
        sSoundInstanceStop(localData.dischargeS);
        sSoundInstanceStop(localData.damageS);
    }

    #endregion
}
