using System;
using System.Runtime.InteropServices;

class BeaconSounds {
    /// <summary>
    /// Per-instance state that every method takes by ref, holding the two sound instance handles
    /// that init creates and the other methods read.
    /// </summary>
    public struct LifePackScriptData {
        public nint completeS;
        public nint pickupS;
    };
    public struct Vec3 {
        public float x;
        public float y;
        public float z;
    };
    public struct Vec2 {
        public float x;
        public float y;
    };

    [DllImport("__Internal")] static extern nint sSoundManagerGenerateSoundInstance(string path);
    [DllImport("__Internal")] static extern void sSoundInstancePlay(nint instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    [DllImport("__Internal")] static extern void sSoundInstanceStop(nint instanceId);
    [DllImport("__Internal")] static extern void sSoundInstanceFadeOut(nint instanceId, int time);
    [DllImport("__Internal")] static extern bool sSoundInstanceIsActive(nint instanceId);
    [DllImport("__Internal")] static extern void sPrintError(string error);
    [DllImport("__Internal")] static extern void sSoundInstancePitch(nint instanceId, float rate);
    [DllImport("__Internal")] static extern void sSoundInstanceVolume(nint instanceId, float rate);
    /// <summary>
    /// Marshal.SizeOf reports the unmanaged layout size of two native-sized integers: 16 bytes in a
    /// 64-bit process, 8 in a 32-bit one.
    /// </summary>
    static int getDataSize() => Marshal.SizeOf(typeof(LifePackScriptData));
    /// <summary>
    /// Must run before the play and stop methods, because until then both handles keep their
    /// default value.
    /// </summary>
    static void init(ref LifePackScriptData localData) {
        localData.completeS = sSoundManagerGenerateSoundInstance("sounds\\beaconsComplete.cws");
        localData.pickupS = sSoundManagerGenerateSoundInstance("sounds\\beaconPickup.cws");
    }

    /// <summary>
    /// Each call replays the one instance created in init rather than creating a new one.
    /// </summary>
    static void beaconsComplete(ref LifePackScriptData localData, Vec3 pos, Vec3 forward) {
        sSoundInstancePlay(localData.completeS, pos, forward);
    }

    static void pickupBeacon(ref LifePackScriptData localData, Vec3 pos, Vec3 forward) {
        sSoundInstancePlay(localData.pickupS, pos, forward);
    }

    /// <summary>
    /// Stops both instances in turn, pickup first, without clearing the handles, so they can be
    /// played again.
    /// </summary>
    static void stopAll(ref LifePackScriptData localData) {
        sSoundInstanceStop(localData.pickupS);
        sSoundInstanceStop(localData.completeS);
    }

    /// <summary>
    /// Makes the same two stop calls as stopAll.
    /// </summary>
    static void destruct(ref LifePackScriptData localData) {
        sSoundInstanceStop(localData.pickupS);
        sSoundInstanceStop(localData.completeS);
    }
}
