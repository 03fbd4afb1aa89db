using System.Runtime.InteropServices;

internal class TinyTurretSounds
{
    //These are external functions that call native code.
    [DllImport("__Internal")]
    private static extern nint sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(nint instanceId,
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos,
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sSoundInstanceSetAttribs(nint instanceId,
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos,
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sSoundInstanceStop(nint instanceId);

    [DllImport("__Internal")]
    private static extern void sPrintError(string error);

    [DllImport("__Internal")]
    private static extern bool sSoundInstanceIsActive(nint instanceId);

    //This functions are called by the native code

    //Returns the size (in bytes) of an object of the type TurretScriptData
    private static int getDataSize()
    {
        // Native code allocates the per-turret storage from this size, so it must match the real
        // byte size of TurretScriptData. With five nint fields on a 64-bit process that is 40
        // bytes.
        return Marshal.SizeOf(typeof(TurretScriptData));
    }

    //This function gets called by the native code before all other function.
    //Use this function to load all sounds and store the instances in localData.
    private static void init(ref TurretScriptData localData)
    {
        // Each sound instance is created once here and reused by every event, so replaying a sound
        // restarts the same instance rather than layering new copies.
        localData.shootS = sSoundManagerGenerateSoundInstance("sounds\\tinyTurretFire.cws");
        localData.idleS = sSoundManagerGenerateSoundInstance("sounds\\tinyTurretIdle.cws");
        localData.deathS = sSoundManagerGenerateSoundInstance("sounds\\tinyTurretDeath.cws");
        localData.damageS = sSoundManagerGenerateSoundInstance("sounds\\tinyTurretDamage.cws");
        localData.reflectS = sSoundManagerGenerateSoundInstance("sounds\\droneReflect.cws");
    }

    //The following function get called on sepcific events.
    //If the function is not implemented it will not be called and therefore not play a sound.
    //You do not have to implement all of them.

    //This function gets called when a turret fires
    private static void fire(ref TurretScriptData localData,
        ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.shootS, pos, forward);
    }

    //This function gets called when a turret changes his state from inactive to idle
    private static void activate(ref TurretScriptData localData,
        ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.idleS, pos, forward);
    }

    //This function gets called when a turret were already dead and recives damage
    private static void deadDamage(ref TurretScriptData localData,
        Vec3 pos, Vec3 forward)
    {
    }

    //This function gets called while a turret is dying
    private static void updateDeath(ref TurretScriptData localData,
        Vec3 pos, Vec3 forward)
    {
    }

    //This function gets called when a turret dies
    private static void death(ref TurretScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.deathS, pos, forward);
        // The idle sound is stopped when the turret dies, so the idle sound started by activate
        // does not keep playing over the death sound.
        sSoundInstanceStop(localData.idleS);
    }

    //This functions gets called when a turret recives damage
    private static void damage(ref TurretScriptData localData,
        ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    //This function gets called when a bullet is reflected
    private static void reflect(ref TurretScriptData localData,
        ref Turret turret, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.reflectS, pos, forward);
    }

    //This function gets called when the simulation is paused
    private static void stopAll(ref TurretScriptData localData)
    {
        // Every instance created in init must be stopped here. A sound added to TurretScriptData
        // also needs a line in this method and in destruct.
        sSoundInstanceStop(localData.shootS);
        sSoundInstanceStop(localData.idleS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.damageS);
        sSoundInstanceStop(localData.reflectS);
    }

    //This function gets called when the programm terminates.
    //You have to stop all sounds.
    private static void destruct(ref TurretScriptData localData)
    {
        // Stopping an instance is the only cleanup done at shutdown. No instance is released here,
        // so none should still be playing when the program ends.
        sSoundInstanceStop(localData.shootS);
        sSoundInstanceStop(localData.idleS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.damageS);
        sSoundInstanceStop(localData.reflectS);
    }

    //A turret object with all relevant data
    public struct Turret
    {
        /// <summary>
        /// Field order and types give the byte layout that native code passes by reference.
        /// Reordering or retyping a field shifts every field after it.
        /// </summary>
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
        public nint target;
        public nint script;
        public nint scriptData;
    }

    //Can be used to store sound instances between function calls.
    //This struct get generated in C code, the size is determined by getDataSize().
    //The struct in C# need to have the same byte layout as in C.
    //We cannot use C# language feature since we need them the order of the veriables.
    //(It is working but it will break with more complex structures, like nested structs)
    //Use CharSet at your own decision
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct TurretScriptData
    {
        /// <summary>
        /// Native code sets these fields only through init. Keep them nint so each slot matches the
        /// pointer width of the native handle.
        /// </summary>
        public nint shootS;
        public nint idleS;
        public nint deathS;
        public nint damageS;
        public nint reflectS;
    }

    //Basic vector storeage
    public struct Vec3
    {
        /// <summary>
        /// The x, y, z order is passed to native code as it stands, so it must match the native
        /// vector layout.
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

}
