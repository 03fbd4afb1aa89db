/*
 * Plays collision sounds through functions exported by the hosting process. init fills each
 * object's CollisionScriptData with sound instance handles and, on its first call only, caches two
 * physics material indices in static fields shared by all objects. impact then uses those handles
 * and the incoming CollisionData to choose which sound to play for a ceramic contact.
 */
using System;
using System.Runtime.InteropServices;

class CollisionDefault {
    /// <summary>
    /// Sequential layout keeps field order fixed so the struct matches the unmanaged memory it is
    /// marshalled to and from.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct CollisionScriptData {
        public IntPtr impactSound;
        public IntPtr hardImpactSound;
        public IntPtr slideSound;
    };

    [StructLayout(LayoutKind.Sequential)]
    public struct Vec3 {
        public float x;
        public float y;
        public float z;
    };

    [StructLayout(LayoutKind.Sequential)]
    public struct CollisionData {
        // position data about the point of contact
        public Vec3 contactPos;
        public Vec3 pos;
        public Vec3 forward;
        public Vec3 normalForce;
        
        // Thing data
        public float mass;
        public float acceleration;
        public bool OtherHandlesSound;
        
        // physics materials
        public ushort materialIndex;
        public ushort materialIndexOther;
    };

    [DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path, string name);
    
    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    
    [DllImport("__Internal")]
    private static extern void sSoundInstanceStop(IntPtr instanceId);
    
    [DllImport("__Internal")]
    private static extern void sPrintError(string error);
    
    [DllImport("__Internal")]
    private static extern ushort sGetPhysicsMaterialIndex(string name);
    
    /// <summary>
    /// Filled once, by the first init call, and guarded by materialsLoaded.
    /// </summary>
    private static ushort defaultMaterial;
    private static ushort ceramic;
    
    private static bool materialsLoaded = false;

    private static int getDataSize () {
        // Gives the unmanaged size, which is three pointers: 24 bytes in a 64-bit process.
        return Marshal.SizeOf(typeof(CollisionScriptData));
    }
    
    private static void init(ref CollisionScriptData localData) {
        // setup sound
                
        localData.impactSound = sSoundManagerGenerateSoundInstance("sounds\\defaultImpact.cws", "defaultImpact");
        localData.hardImpactSound = sSoundManagerGenerateSoundInstance("sounds\\defaultHardImpact.cws", "defaultHardImpact");
        if (!materialsLoaded) {
            defaultMaterial = sGetPhysicsMaterialIndex("default");
            ceramic = sGetPhysicsMaterialIndex("ceramic");
            materialsLoaded = true;
        }
    }
    
    private static void impact(ref CollisionScriptData localData, ref CollisionData data) {
        // The index is looked up again here, so the comparison below uses the value the host
        // returns now rather than the one cached in init.
        ceramic = sGetPhysicsMaterialIndex("ceramic");
        
        if (data.materialIndex == ceramic) {
            // No sound plays when the other object handles it. Otherwise acceleration 350 plays
            // the hard impact, 150 plays the normal impact, and 100 or less plays nothing.
            if (!data.OtherHandlesSound)
                if (data.acceleration > 300) 
                    sSoundInstancePlay(localData.hardImpactSound, data.pos, data.forward);
                else if (data.acceleration > 100) 
                    sSoundInstancePlay(localData.impactSound, data.pos, data.forward);
        }
    }
}
