/*
 * Drives a turret's sound effects through a native sound manager, reached by P/Invoke into the
 * host process. init creates seven sound instances and stores their handles in a TurretScriptData,
 * which every other method reads, so init must run on a struct before any event method uses it.
 * Each event method plays or stops particular handles, placing played sounds at the given position
 * and forward direction. The stun sounds form a pair: stunStart begins both the one-shot and the
 * loop, and stunEnd or awake stops both. stopAll and destruct halt all seven instances.
 */
using System;
using System.Runtime.InteropServices;

internal class TurretSounds {
  /// <summary>
  /// "__Internal" resolves these entry points from the running host process rather than from a
  /// separate library.
  /// </summary>
  [DllImport("__Internal")]
  private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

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

  public struct Vec2 {
    public float x, y;
  }

  public struct Vec3 {
    public float x, y, z;
  }

  /// <summary>
  /// Holds opaque native handles, one per sound instance, which are filled only by init.
  /// </summary>
  public struct TurretScriptData {
    public IntPtr shootS;
    public IntPtr deactivateS;
    public IntPtr stunStartS;
    public IntPtr stunS;
    public IntPtr activateS;
    public IntPtr damageS;
    public IntPtr reflectS;
  }
  
  public struct Turret  {
    public Vec3 aimDir;
    public Vec3 upVec;
    public Vec3 forwardVec;
    public Vec3 sideVec;
    
    public Vec3 pos;
    public Vec2 restrictions;

    public byte ammunition;
    public float reloadTime;
    public float hp;
    public bool haveAmmo;

    public IntPtr target;

    public IntPtr script;
    public IntPtr scriptData;
  }

  /// <summary>
  /// Gives the unmanaged size of TurretScriptData, which is seven handles: for example 7 × 8 = 56
  /// bytes in a 64-bit process, or 28 bytes in a 32-bit one.
  /// </summary>
  private static int getDataSize() {
    return Marshal.SizeOf(typeof(TurretScriptData));
  }

  /// <summary>
  /// Each path gets its own instance, so each of the seven sounds can be played and stopped on its
  /// own without cutting off the others.
  /// </summary>
  private static void init(ref TurretScriptData localData) {
    localData.shootS = sSoundManagerGenerateSoundInstance("sounds\\turretFire.cws");
    localData.deactivateS = sSoundManagerGenerateSoundInstance("sounds\\turretDeactivate.cws");
    localData.stunStartS = sSoundManagerGenerateSoundInstance("sounds\\turretStunStart.cws");
    localData.stunS = sSoundManagerGenerateSoundInstance("sounds\\turretStunLoop.cws");
    localData.activateS = sSoundManagerGenerateSoundInstance("sounds\\turretActivate.cws");
    localData.damageS = sSoundManagerGenerateSoundInstance("sounds\\turretDamage.cws");
    localData.reflectS = sSoundManagerGenerateSoundInstance("sounds\\droneReflect.cws");
  }

  private static void fire(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    sSoundInstancePlay(localData.shootS, pos, forward);
  }

  private static void deadDamage(ref TurretScriptData localData, Vec3 pos,Vec3 forward) {
  }

  private static void updateDeath(ref TurretScriptData localData, Vec3 pos, Vec3 forward) {
  }

  private static void death(ref TurretScriptData localData, Vec3 pos, Vec3 forward) {
    sSoundInstancePlay(localData.deactivateS, pos, forward);
  }

  private static void damage(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    sSoundInstancePlay(localData.damageS, pos, forward);
  }

  private static void reflect(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    sSoundInstancePlay(localData.reflectS, pos, forward);
  }

  private static void stunStart(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    // Starting the loop together with the one-shot makes the loop run under the opening sound;
    // stun replays only the loop.
    sSoundInstancePlay(localData.stunStartS, pos, forward);
    sSoundInstancePlay(localData.stunS, pos, forward);
  }

  private static void stun(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    sSoundInstancePlay(localData.stunS, pos, forward);
  }

  private static void stunEnd(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    // Both stun handles are stopped here, because stunStart started both of them.
    sSoundInstanceStop(localData.stunStartS);
    sSoundInstanceStop(localData.stunS);
  }


  /// <summary>
  /// Clears any stun sounds still playing before the activation sound, so waking from a stun does
  /// not overlap the stun loop.
  /// </summary>
  private static void awake(ref TurretScriptData localData, ref Turret turret, Vec3 pos, Vec3 forward) {
    sSoundInstanceStop(localData.stunStartS);
    sSoundInstanceStop(localData.stunS);
    sSoundInstancePlay(localData.activateS, pos, forward);
  }

  /// <summary>
  /// Stops every handle, including both stun sounds, but frees none of them; destruct performs the
  /// same seven stops.
  /// </summary>
  private static void stopAll(ref TurretScriptData localData) {
    sSoundInstanceStop(localData.shootS);
    sSoundInstanceStop(localData.deactivateS);
    sSoundInstanceStop(localData.stunStartS);
    sSoundInstanceStop(localData.stunS);
    sSoundInstanceStop(localData.damageS);
    sSoundInstanceStop(localData.activateS);
    sSoundInstanceStop(localData.reflectS);
  }

  private static void destruct(ref TurretScriptData localData) {
    sSoundInstanceStop(localData.shootS);
    sSoundInstanceStop(localData.deactivateS);
    sSoundInstanceStop(localData.stunStartS);
    sSoundInstanceStop(localData.stunS);
    sSoundInstanceStop(localData.damageS);
    sSoundInstanceStop(localData.activateS);
    sSoundInstanceStop(localData.reflectS);
  }
}
