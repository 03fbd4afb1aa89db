/*
 * Plays a prism turret's sound effects through native sound functions imported from the host
 * process. init creates four sound instances and stores their handles in a TurretScriptData value
 * passed in by reference. The event methods (fire, damage, death, startCharge, stopCharge) each
 * play or stop one of those handles at the given position and facing. init must run before any
 * event method uses the handles, and stopAll and destruct stop all four. getDataSize reports how
 * much unmanaged storage each turret's data needs.
 */
using System;
using System.Runtime.InteropServices;
using Turret = TurretSounds.Turret;

partial class PrismTurretSounds
{
    #region Structs

    // Script using structs
    public struct Vec3
    {
        /// <summary>
        /// The three floats stay in x, y, z order because the struct is handed to native code by
        /// pointer and read with that layout.
        /// </summary>
        public float x;
        public float y;
        public float z;
    }

    public struct Vec2
    {
        public float x;
        public float y;
    }

    // Script defined structs
    public struct TurretScriptData
    {
        /// <summary>
        /// Each field holds a native sound-instance handle and stays IntPtr.Zero until init assigns
        /// it.
        /// </summary>
        public IntPtr shootS;
        public IntPtr deathS;
        public IntPtr damageS;
        public IntPtr chargeLaserS;
    }

    #endregion

    #region Functions

    private static int getDataSize()
    {
        // With four pointer-sized fields this is four pointer widths, for example 4 × 8 = 32 bytes
        // in a 64-bit process.
        return Marshal.SizeOf(typeof(TurretScriptData));
    }

    private static void init(ref TurretScriptData localData)
    {
        // Each call creates a new instance, so every turret's data holds its own four handles.
        localData.shootS = sSoundManagerGenerateSoundInstance("prismTurretFire.cws");
        localData.deathS = sSoundManagerGenerateSoundInstance("prismTurretDeath.cws");
        localData.damageS = sSoundManagerGenerateSoundInstance("prismTurretDamage.cws");
        localData.chargeLaserS = sSoundManagerGenerateSoundInstance("prismTurretCharge.cws");
    }

    private static void fire(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.shootS, pos, forward);
    }

    private static void deadDamage(ref TurretScriptData localData, Vec3 pos, Vec3 forward)
    {

    }
    private static void updateDeath(ref TurretScriptData localData, Vec3 pos, Vec3 forward)
    {

    }

    private static void death(ref TurretScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.deathS, pos, forward);
    }

    private static void damage(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    private static void stopCharge(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward)
    {
        // Stops the same handle that startCharge plays, so the two calls form a start/stop pair.
        sSoundInstanceStop(localData.chargeLaserS);
    }

    private static void startCharge(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.chargeLaserS, pos, forward);
    }

    private static void stopAll(ref TurretScriptData localData)
    {
        sSoundInstanceStop(localData.shootS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.damageS);
        sSoundInstanceStop(localData.chargeLaserS);
    }

    private static void destruct(ref TurretScriptData localData)
    {
        sSoundInstanceStop(localData.shootS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.damageS);
        sSoundInstanceStop(localData.chargeLaserS);
    }

    #endregion

    #region Externs
    /// <summary>
    /// "__Internal" resolves these entry points from the host executable itself rather than from a
    /// separate library.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
    extern static IntPtr sSoundManagerGenerateSoundInstance(string path);
    /// <summary>
    /// LPStruct with [In] passes the position and facing as pointers to read-only copies.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
    extern static void sSoundInstancePlay(IntPtr instanceId, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 pos, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 forward);
    [DllImport("__Internal", EntryPoint = "sSoundInstanceSetAttribs")]
    extern static void sSoundInstanceSetAttribs(IntPtr instanceId, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 pos, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 forward);
    [DllImport("__Internal", EntryPoint = "sSoundInstanceStop")]
    extern static void sSoundInstanceStop(IntPtr instanceId);
    [DllImport("__Internal", EntryPoint = "sPrintError")]
    extern static void sPrintError(string error);
    [DllImport("__Internal", EntryPoint = "sSoundInstanceIsActive")]
    extern static bool sSoundInstanceIsActive(IntPtr instanceId);
    #endregion
}
