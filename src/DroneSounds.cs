/*
 * Plays drone sound effects through native sound calls. init creates one sound instance per drone
 * state and stores the handles in a DroneScriptData block, and getDataSize reports that block's
 * size. Each state handler then plays, pitches, moves or stops one of those instances. Apart from
 * the handles, the only shared state is the dead flag: death sets it, impact reads it to choose
 * between the two impact sounds, and reset clears it after stopping every instance. init has to
 * run before any handler, because only init fills the handles that the handlers use.
 */
using System;
using System.Runtime.InteropServices;

class DroneSounds
{
    /// <summary>
    /// Sequential layout keeps the three floats in declared order with no reordering, so native
    /// calls that take a Vec3 by pointer read x, y and z at fixed offsets.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct Vec3
    {
        public float x, y, z;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct Vec2
    {
        public float x, y;
    }

    /// <summary>
    /// Fields stay in declared order, so adding, removing or resizing a field shifts every later
    /// offset for any code that reads this memory as a struct.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct Drone
    {
        public double mMoveDist;

        public double mLastPlacementPos;

        public Vec3 mAimDir;

        public Vec3 mSideVec;

        public Vec3 mPos;

        public float mFov;

        public float mBootTime;

        public float mHp;

        public float mDamage;

        public float mDischargeRange;

        public float mAttackRange;

        public float mInterestTime;

        public float mNormalSpeed;

        public float mAdvanceSpeed;

        public float mAggressiveness;

        public float mPatrolZoneRadius;

        public IntPtr mTarget;

        public IntPtr actor;

        public IntPtr mTail1;

        public IntPtr mTail2;

        public IntPtr mTail3;

        public IntPtr mTail4;

        public IntPtr mTail5;

        public IntPtr script;
        public IntPtr scriptData;

        public byte mTurnMode;

        public byte mTailLast;
    }

    // Structure holding IDs for what this script should be playing given what
    // state the drone is in.
    [StructLayout(LayoutKind.Sequential)]
    public struct DroneScriptData
    {
        public IntPtr patrolS;    // The drone is bored and walking around aimlessly
        public IntPtr chaseS;     // The drone is seeking out the player
        public IntPtr dischargeS; // The drone fires a projectile for a high-damage attack
        public IntPtr awakenS;    // The drone is charging it's discharge passing the threshold
        public IntPtr noticeS;    // The drone has just switched into a chasing state
        public IntPtr deathS;     // The drone has run out of health
        public IntPtr reflectS;   // The drone has fully charged it's discharge
        public IntPtr impactS;    // The drone has hit something replaces impactAliveS
        public IntPtr impactAliveS; // The drone has hit something 
        public IntPtr damageS; // The drone has taken damage
        // Death can only happen once otherwise sound effect will stack 
        public bool dead;
    }

    // Structure holding important collision points that's useful for computing
    // more accurate sounds. This is a rather hacky approach as it will store
    // the force and direction of the collision from whatever small piece of geometry
    // the drone happens to collide with during a frame.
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
        public ushort materialIndex;
        public ushort materialIndexOther;
    }



    /// <summary>
    /// Marshal.SizeOf gives the unmanaged size, not the managed one. By default the bool marshals
    /// as 4 bytes, so on a 64-bit process ten 8-byte handles plus 4 bytes is 84, padded to 88.
    /// </summary>
    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(DroneScriptData));
    }

    /// <summary>
    /// Every handle and the dead flag are set here. A handler called before init would pass zero
    /// handles to the native calls.
    /// </summary>
    static void init(ref DroneScriptData localData)
    {
        localData.patrolS = sSoundManagerGenerateSoundInstance("sounds\\dronePatrol.cws");
        localData.chaseS = sSoundManagerGenerateSoundInstance("sounds\\droneChase.cws");
        localData.dischargeS = sSoundManagerGenerateSoundInstance("sounds\\droneDischarge.cws");
        localData.awakenS = sSoundManagerGenerateSoundInstance("sounds\\droneAwaken.cws");
        localData.noticeS = sSoundManagerGenerateSoundInstance("sounds\\droneNotice.cws");
        localData.deathS = sSoundManagerGenerateSoundInstance("sounds\\droneDeath.cws");
        localData.reflectS = sSoundManagerGenerateSoundInstance("sounds\\droneReflect.cws");
        localData.impactAliveS = sSoundManagerGenerateSoundInstance("dronePhysicsImpact.cws");
        localData.impactS = sSoundManagerGenerateSoundInstance("enemyPhysicsImpact.cws");
        localData.damageS = sSoundManagerGenerateSoundInstance("droneDamage.cws");
        localData.dead = false;
    }

    [DllImport("__Internal")]
    static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    static void patrol(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.patrolS, pos, forward);
    }

    static void patrolEnd(ref DroneScriptData localData)
    {
        sSoundInstanceStop(localData.patrolS);
    }

    static void notice(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.noticeS, pos, forward);
    }

    /// <summary>
    /// While the notice instance is still active, chase neither sets the pitch nor plays, so the
    /// chase sound can only start once notice has finished.
    /// </summary>
    static void chase(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        if (!(sSoundInstanceIsActive(localData.noticeS)))
        {
            float dist = sDistanceToListener(pos);
            float pitch = 1.0f;
            float maxd = 100.0f;
            // Pitch rises from 1 toward 2 as the listener gets closer, using prop = (130 - dist) /
            // 100. At dist 94, prop is 0.36, its square root is 0.6, and pitch is 1.6. At dist 30,
            // pitch is 2. At dist 130 or more, this branch is skipped and pitch stays 1. Below
            // dist 30, prop goes over 1, so dist 0 gives a pitch of about 2.14.
            if (dist < maxd + 30.0f)
            {
                float prop = ((maxd - dist) + 30.0f) / maxd;
                prop = (float)Math.Sqrt(prop);
                // The factor (2 - 1) is the width of the pitch range, so prop is added on top of
                // the base pitch of 1.
                pitch += prop * (2.0f - 1.0f);
            }
            // The pitch is set before Play, so each call applies the current distance to the chase
            // instance.
            sSoundInstancePitch(localData.chaseS, pitch);
            sSoundInstancePlay(localData.chaseS, pos, forward);
        }
    }

    static void chaseEnd(ref DroneScriptData localData)
    {
        sSoundInstanceStop(localData.chaseS);
    }

    static void discharge(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.dischargeS, pos, forward);
    }

    /// <summary>
    /// Changes only the position and facing of the death instance, without playing it again as
    /// death does.
    /// </summary>
    static void updateDeath(ref DroneScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstanceSetAttribs(localData.deathS, pos, forward);
    }

    /// <summary>
    /// Setting dead makes later impact calls use impactS instead of impactAliveS. Only reset clears
    /// the flag.
    /// </summary>
    static void death(ref DroneScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.deathS, pos, forward);
        localData.dead = true;
    }

    static void awaken(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.awakenS, pos, forward);
    }

    static void reflect(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.reflectS, pos, forward);
    }

    /// <summary>
    /// LPStruct with In passes each Vec3 to native code as a pointer, and any native changes are
    /// not copied back.
    /// </summary>
    [DllImport("__Internal")]
    static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    static extern void sSoundInstanceSetAttribs(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    static extern void sSoundInstanceStop(IntPtr instanceId);
    
    /// <summary>
    /// With default marshaling, the bool return is read as a 4-byte native BOOL.
    /// </summary>
    [DllImport("__Internal")]
    static extern bool sSoundInstanceIsActive(IntPtr instanceId);
    
    /// <summary>
    /// The sound is placed at the collision's pos and forward, not at contactPos. The sound chosen
    /// depends on whether death has already been called.
    /// </summary>
    static void impact(ref DroneScriptData localData, ref CollisionData data)
    {
        if (localData.dead)
        {
            sSoundInstancePlay(localData.impactS, data.pos, data.forward);
            return;
        }
        sSoundInstancePlay(localData.impactAliveS, data.pos, data.forward);
    }

    /// <summary>
    /// Uses the same impactS instance that impact uses for a dead drone.
    /// </summary>
    static void deadDamage(ref DroneScriptData localData, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.impactS, pos, forward);
    }

    static void damage(ref DroneScriptData localData, ref Drone drone, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.damageS, pos, forward);
    }

    /// <summary>
    /// Keeps all handles and stops every instance, then clears dead so impact goes back to
    /// impactAliveS. No new instances are created, so init does not need to run again.
    /// </summary>
    static void reset(ref DroneScriptData localData)
    {
        stopAll(ref localData);
        localData.dead = false;
    }

    /// <summary>
    /// Stop is called on all ten handles, whichever state the drone was in.
    /// </summary>
    static void stopAll(ref DroneScriptData localData)
    {
        sSoundInstanceStop(localData.patrolS);
        sSoundInstanceStop(localData.chaseS);
        sSoundInstanceStop(localData.dischargeS);
        sSoundInstanceStop(localData.awakenS);
        sSoundInstanceStop(localData.noticeS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.reflectS);
        sSoundInstanceStop(localData.impactS);
        sSoundInstanceStop(localData.impactAliveS);
        sSoundInstanceStop(localData.damageS);
    }

    /// <summary>
    /// Stops the same ten instances in the same order as stopAll, but leaves dead unchanged.
    /// </summary>
    static void destruct(ref DroneScriptData localData)
    {
        sSoundInstanceStop(localData.patrolS);
        sSoundInstanceStop(localData.chaseS);
        sSoundInstanceStop(localData.dischargeS);
        sSoundInstanceStop(localData.awakenS);
        sSoundInstanceStop(localData.noticeS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.reflectS);
        sSoundInstanceStop(localData.impactS);
        sSoundInstanceStop(localData.impactAliveS);
        sSoundInstanceStop(localData.damageS);
    }

    [DllImport("__Internal")]
    static extern void sPrintError(string error);

    /// <summary>
    /// chase uses the returned distance to scale its pitch. pos is passed by pointer, like the Vec3
    /// arguments of Play.
    /// </summary>
    [DllImport("__Internal")]
    static extern float sDistanceToListener([In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos);

    /// <summary>
    /// chase passes rates from 1 upward, with larger values for a closer listener.
    /// </summary>
    [DllImport("__Internal")]
    static extern void sSoundInstancePitch(IntPtr instanceId, float rate);
}
