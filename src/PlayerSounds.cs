/*
 * Keeps one set of native sound instances per player and plays, stops, fades or retunes them as
 * movement and combat events arrive. All audio work goes through functions imported from
 * "__Internal", so the C# side only holds opaque IntPtr handles and passes positions and
 * directions across. init must run first: it creates every instance and stores its handle in a
 * PlayerScriptData, and each event method then reads those handles. The struct is passed by ref so
 * that the footstep and ledge timers written by walk, ledge, endWalk and ledgeEnd carry over from
 * one call to the next. stopAll and destruct both stop all 34 handles.
 */
using System;
using System.Runtime.InteropServices;

class PlayerSounds
{
    /// <summary>
    /// The fields are laid out in x, y, z order, and that is how they are marshaled to native code,
    /// so reordering them changes what the native side reads.
    /// </summary>
    public struct Vec3
    {
        public float x, y, z;
    }

    public struct Vec2
    {
        public float x, y;
    }

    /// <summary>
    /// Holds 34 sound handles and two timers; getDataSize measures this struct with Marshal.SizeOf,
    /// so adding, removing or reordering fields changes the size it reports.
    /// </summary>
    public struct PlayerScriptData
    {
        /// <summary>
        /// boostS is the loop that follows boostStartS; boost plays it only once the start sound is
        /// no longer active.
        /// </summary>
        public IntPtr boostS;
        public IntPtr boostStartS;
        public IntPtr boostEndS;
        public IntPtr boostChargeLoopS;
        public IntPtr boostFailS;

        public IntPtr walkS;
        public IntPtr dashS;
        public IntPtr landS;
        public IntPtr landHardS;
        public IntPtr airJumpS;

        public IntPtr damageProjectileS;
        public IntPtr damageShockS;
        public IntPtr damageShockExplosionS;
        public IntPtr damageExplosionS;

        public IntPtr heavyCollisionS;
        public IntPtr throwbackCollisionS;

        public IntPtr throwbackRiseS;

        public IntPtr kickOffS;
        public IntPtr kickOffEdgeS;

        public IntPtr slideLoopS;
        public IntPtr wallSlideLoopS;
        public IntPtr wallSlideS;
        public IntPtr airRecoverS;


        public IntPtr prepareJumpS;
        public IntPtr fallToEdgeS;
        public IntPtr ledgingS;
        public IntPtr grabEdgeS;

        public IntPtr climbEdgeS;

        public IntPtr deathS;
        public IntPtr getHpS;
        public IntPtr getEnergyS;
        public IntPtr respawnS;

        public IntPtr cpPlaceStartS;
        public IntPtr cpPlaceEndS;

        /// <summary>
        /// Seconds piled up toward the next footstep; init and endWalk set it to 999 so that the
        /// next walk call plays a step at once.
        /// </summary>
        public float walkTimer;
        /// <summary>
        /// Seconds piled up toward the next ledging sound; it starts at 0, so the first sound waits
        /// a full 0.6 s.
        /// </summary>
        public float ledgeTimer;
    }

    public struct Agent
    {
        public Vec3 position;
        public Vec3 velocity;
        public Vec3 forward;
        public Vec3 side;
        public float hp;
        public IntPtr orientation;
        public bool forcedWalk;
    }

    //sound emitters
    [DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
    static private extern IntPtr sSoundManagerGenerateSoundInstance(String path);

    /// <summary>
    /// pos and forward are marshaled as [In] pointers to the structs, so any change the native side
    /// makes is not copied back into the caller's values.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
    static private extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal", EntryPoint = "sSoundInstanceStop")]
    static private extern void sSoundInstanceStop(IntPtr instanceId);

    /// <summary>
    /// Callers pass 200 to fade the looping sounds and 100 for the checkpoint start sound.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstanceFadeOut")]
    static private extern void sSoundInstanceFadeOut(IntPtr instanceId, int time);

    /// <summary>
    /// boost, failBoost and wallSlide use this check to chain a one-shot sound into a loop, or to
    /// avoid restarting a sound that is already playing.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstanceIsActive")]
    static private extern bool sSoundInstanceIsActive(IntPtr instanceId);

    [DllImport("__Internal", EntryPoint = "sPrintError")]
    static private extern void sPrintError(String error);

    /// <summary>
    /// Used by boostCharge and slide to shift pitch as charge time or speed changes.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstancePitch")]
    static private extern void sSoundInstancePitch(IntPtr instanceId, float rate);

    /// <summary>
    /// Only slide sets volume; it clamps the value to at most 1.0 before the call.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSoundInstanceVolume")]
    static private extern void sSoundInstanceVolume(IntPtr instanceId, float rate);

    //damage type
    public const uint DMG_PROJECTILE = 0;
    public const uint DMG_SHOCK = 1;
    public const uint DMG_SHOCK_EXPLOSION = 2;
    public const uint DMG_EXPLOSION = 3;

    /// <summary>
    /// Returns the unmanaged size in bytes of PlayerScriptData, the 34 IntPtr handles plus two
    /// floats, as Marshal computes it for the current platform.
    /// </summary>
    static private int getDataSize()
    {
        return Marshal.SizeOf(typeof(PlayerScriptData));
    }

    /// <summary>
    /// Creates one native instance for each sound path and stores the handle in the matching field,
    /// covering all 34 handles. Any other method called before this one reads zero handles.
    /// </summary>
    static private void init(ref PlayerScriptData localData)
    {
        localData.boostS = sSoundManagerGenerateSoundInstance("sounds\\playerBoosterLoop.cws");
        localData.boostStartS = sSoundManagerGenerateSoundInstance("sounds\\playerBoosterStart.cws");
        localData.boostEndS = sSoundManagerGenerateSoundInstance("sounds\\playerBoosterEnd.cws");
        localData.boostChargeLoopS = sSoundManagerGenerateSoundInstance("sounds\\playerBoosterChargeLoop.cws");
        localData.boostFailS = sSoundManagerGenerateSoundInstance("sounds\\playerBoosterFail.cws");

        localData.walkS = sSoundManagerGenerateSoundInstance("sounds\\PlayerFootsteps.cws");
        localData.dashS = sSoundManagerGenerateSoundInstance("sounds\\playerDash.cws");

        localData.airJumpS = sSoundManagerGenerateSoundInstance("sounds\\playerAirJump.cws");
        localData.landS = sSoundManagerGenerateSoundInstance("sounds\\playerLand.cws");
        localData.landHardS = sSoundManagerGenerateSoundInstance("sounds\\playerLandHard.cws");

        localData.damageProjectileS = sSoundManagerGenerateSoundInstance("sounds\\playerDamageProjectile.cws");
        localData.damageShockS = sSoundManagerGenerateSoundInstance("sounds\\playerDamageShock.cws");
        localData.damageShockExplosionS = sSoundManagerGenerateSoundInstance("sounds\\playerDamageShockExplosion.cws");
        localData.damageExplosionS = sSoundManagerGenerateSoundInstance("sounds\\playerDamageExplosion.cws");

        localData.heavyCollisionS = sSoundManagerGenerateSoundInstance("sounds\\playerHeavyCollision.cws");
        localData.throwbackCollisionS = sSoundManagerGenerateSoundInstance("sounds\\playerThrowbackCollision.cws");

        localData.throwbackRiseS = sSoundManagerGenerateSoundInstance("sounds\\playerThrowbackRise.cws");

        localData.kickOffS = sSoundManagerGenerateSoundInstance("sounds\\playerKickOff.cws");
        localData.kickOffEdgeS = sSoundManagerGenerateSoundInstance("sounds\\playerKickOffEdge.cws");

        localData.slideLoopS = sSoundManagerGenerateSoundInstance("sounds\\playerSlideLoop.cws");
        localData.wallSlideLoopS = sSoundManagerGenerateSoundInstance("sounds\\playerWallSlideLoop.cws");
        localData.wallSlideS = sSoundManagerGenerateSoundInstance("sounds\\playerWallSlide.cws");
        localData.airRecoverS = sSoundManagerGenerateSoundInstance("sounds\\playerAirRecover.cws");
        localData.prepareJumpS = sSoundManagerGenerateSoundInstance("sounds\\playerPrepareJump.cws");
        localData.fallToEdgeS = sSoundManagerGenerateSoundInstance("sounds\\playerFallToEdge.cws");

        localData.grabEdgeS = sSoundManagerGenerateSoundInstance("sounds\\playerGrabEdge.cws");
        localData.ledgingS = sSoundManagerGenerateSoundInstance("sounds\\playerLedging.cws");
        localData.climbEdgeS = sSoundManagerGenerateSoundInstance("sounds\\playerClimbEdge.cws");

        localData.deathS = sSoundManagerGenerateSoundInstance("sounds\\playerDeath.cws");
        localData.getHpS = sSoundManagerGenerateSoundInstance("sounds\\playerHealthGain.cws");
        localData.getEnergyS = sSoundManagerGenerateSoundInstance("sounds\\playerEnergyGain.cws");
        localData.respawnS = sSoundManagerGenerateSoundInstance("sounds\\playerRespawn.cws");

        localData.cpPlaceStartS = sSoundManagerGenerateSoundInstance("sounds\\playerPlaceCheckpointStart.cws");
        localData.cpPlaceEndS = sSoundManagerGenerateSoundInstance("sounds\\playerPlaceCheckpointEnd.cws");

        // With 999, the first walk call trips the threshold at once: for dt = 0.016 the timer
        // becomes 999.016, the loop subtracts 0.26 until the timer is at most 0.26, and one step
        // plays.
        localData.walkTimer = 999;
        localData.ledgeTimer = 0;
    }

    static private void boostStart(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.boostStartS, pos, forward);
    }

    /// <summary>
    /// Meant to be called repeatedly while boosting. The loop is started only after boostStartS has
    /// stopped being active, so start and loop do not overlap.
    /// </summary>
    static private void boost(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        if (!sSoundInstanceIsActive(localData.boostStartS))
        {
            sSoundInstancePlay(localData.boostS, pos, forward);
        }
    }

    /// <summary>
    /// Pitch rises linearly with charge time, 0.6 + 0.8·time, and is capped at 2.2, which it
    /// reaches at time = 2.0. For example, time 0.5 gives pitch 1.0. There is no lower clamp, so a
    /// negative time gives a pitch below 0.6.
    /// </summary>
    static private void boostCharge(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward, float time)
    {
        sSoundInstancePlay(localData.boostChargeLoopS, pos, forward);
        float pitch = 0.6f + time * 0.8f;
        if (pitch > 2.2f)
        {
            pitch = 2.2f;
        }
        sSoundInstancePitch(localData.boostChargeLoopS, pitch);
    }

    /// <summary>
    /// Stops only the charge loop; dash also stops it on its own.
    /// </summary>
    static private void boostChargeEnd(ref PlayerScriptData localData)
    {
        sSoundInstanceStop(localData.boostChargeLoopS);
    }

    /// <summary>
    /// Plays the end sound and then stops both the loop and the start sound, so a start sound that
    /// is still playing is cut off as well.
    /// </summary>
    static private void endBoost(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.boostEndS, pos, forward);
        sSoundInstanceStop(localData.boostS);
        sSoundInstanceStop(localData.boostStartS);
    }

    /// <summary>
    /// The guard keeps repeated calls from restarting the fail sound while it plays. On the first
    /// call, start and loop are silenced before the fail sound begins.
    /// </summary>
    static private void failBoost(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        if (!sSoundInstanceIsActive(localData.boostFailS))
        {
            sSoundInstanceStop(localData.boostStartS);
            sSoundInstanceStop(localData.boostS);
            sSoundInstancePlay(localData.boostFailS, pos, forward);
        }
    }

    /// <summary>
    /// Stopping the charge loop here ends the charge audio when a dash fires, with no separate
    /// boostChargeEnd call.
    /// </summary>
    static private void dash(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.dashS, pos, forward);
        sSoundInstanceStop(localData.boostChargeLoopS);
    }

    static private void airJump(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.airJumpS, pos, forward);
    }

    static private void airRecover(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.airRecoverS, pos, forward);
    }

    /// <summary>
    /// Adds dt and plays one ledging sound each time the total passes 0.6 s. The do-while removes
    /// every whole period, so one long frame plays only once. For example, dt 1.5 from 0 gives 1.5,
    /// then 0.9, then 0.3, and one sound plays with 0.3 carried over.
    /// </summary>
    static private void ledge(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward, float dt)
    {
        localData.ledgeTimer += dt;
        if (localData.ledgeTimer > 0.6f)
        {
            do
            {
                localData.ledgeTimer -= 0.6f;
            } while (localData.ledgeTimer > 0.6f);
            sSoundInstancePlay(localData.ledgingS, pos, forward);
        }
    }
    /// <summary>
    /// Fades the ledging sound and resets the timer to 0, so the next ledge sequence waits a full
    /// 0.6 s. endWalk does the reverse and sets 999 so a step plays at once.
    /// </summary>
    static private void ledgeEnd(ref PlayerScriptData localData)
    {
        sSoundInstanceFadeOut(localData.ledgingS, 200);
        localData.ledgeTimer = 0.0f;
    }

    static private void grabEdge(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.grabEdgeS, pos, forward);
    }

    static private void climbEdge(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.climbEdgeS, pos, forward);
    }

    static private void fallToEdge(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.fallToEdgeS, pos, forward);
    }

    static private void land(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.landS, pos, forward);

    }

    static private void landHard(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.landHardS, pos, forward);
    }

    static private void heavyCollision(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.heavyCollisionS, pos, forward);
    }

    static private void throwbackCollision(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.throwbackCollisionS, pos, forward);

    }

    static private void throwbackRise(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.throwbackRiseS, pos, forward);
    }

    /// <summary>
    /// Picks the sound by the DMG_ constant. Any value outside 0–3 matches no case and plays
    /// nothing.
    /// </summary>
    static private void damage(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward, uint dmgType)
    {
        switch (dmgType)
        {
            case DMG_PROJECTILE:
                sSoundInstancePlay(localData.damageProjectileS, pos, forward);
                break;
            case DMG_SHOCK:
                sSoundInstancePlay(localData.damageShockS, pos, forward);
                break;
            case DMG_SHOCK_EXPLOSION:
                sSoundInstancePlay(localData.damageShockExplosionS, pos, forward);
                break;
            case DMG_EXPLOSION:
                sSoundInstancePlay(localData.damageExplosionS, pos, forward);
                break;
        }
    }

    static private void death(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.deathS, pos, forward);
    }

    static private void prepareJump(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.prepareJumpS, pos, forward);
    }

    static private void kickOff(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.kickOffS, pos, forward);
    }

    static private void kickOffEdge(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.kickOffEdgeS, pos, forward);
    }

    static private void wallSlideStart(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.wallSlideS, pos, forward);
    }

    /// <summary>
    /// Fades the loop and stops the one-shot start sound outright, so ending a slide that is still
    /// in its start sound cuts it off.
    /// </summary>
    static private void wallSlideEnd(ref PlayerScriptData localData)
    {
        sSoundInstanceFadeOut(localData.wallSlideLoopS, 200);
        sSoundInstanceStop(localData.wallSlideS);
    }

    /// <summary>
    /// Follows the same chaining as boost: the loop is started only when the one-shot wallSlideS is
    /// no longer active.
    /// </summary>
    static private void wallSlide(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        if (!sSoundInstanceIsActive(localData.wallSlideS))
        {
            sSoundInstancePlay(localData.wallSlideLoopS, pos, forward);
        }
    }

    /// <summary>
    /// Fades the slide loop; volume and pitch stay as slide last set them until slide is called
    /// again.
    /// </summary>
    static private void slideEnd(ref PlayerScriptData localData)
    {
        sSoundInstanceFadeOut(localData.slideLoopS, 200);
    }

    /// <summary>
    /// Volume is 0.75·speed, capped at 1.0, and pitch is 0.6 + speed/1.5 with no cap. For example,
    /// speed 1.0 gives volume 0.75 and pitch about 1.27, and speed 2.0 gives volume 1.0 (from 1.5)
    /// and pitch about 1.93.
    /// </summary>
    static private void slide(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward, float speed)
    {
        sSoundInstancePlay(localData.slideLoopS, pos, forward);

        float volume = speed * 0.75f;
        if (volume > 1.0f)
        {
            volume = 1.0f;
        }
        sSoundInstanceVolume(localData.slideLoopS, volume);

        float pitch = 0.6f + speed / 1.5f;
        sSoundInstancePitch(localData.slideLoopS, pitch);
    }

    /// <summary>
    /// Plays one footstep per 0.26 s of accumulated dt and carries the remainder between calls. For
    /// example, with the timer at 0.2 and dt 0.1, it reaches 0.3, drops to 0.04, and one step
    /// plays. A single long frame still plays only one step.
    /// </summary>
    static private void walk(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward, float dt)
    {
        localData.walkTimer += dt;
        if (localData.walkTimer > 0.26f)
        {
            do
            {
                localData.walkTimer -= 0.26f;
            } while (localData.walkTimer > 0.26f);
            sSoundInstancePlay(localData.walkS, pos, forward);
        }
    }

    /// <summary>
    /// Fades the footstep sound and sets the timer back to 999, so walking again plays its first
    /// step at once instead of waiting 0.26 s.
    /// </summary>
    static private void endWalk(ref PlayerScriptData localData)
    {
        sSoundInstanceFadeOut(localData.walkS, 200);
        localData.walkTimer = 999;
    }

    static private void getHp(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.getHpS, pos, forward);
    }

    static private void getEnergy(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.getEnergyS, pos, forward);
    }

    static private void respawn(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.respawnS, pos, forward);
    }

    /// <summary>
    /// Starts the checkpoint sound. placeCheckpointStop fades it if placing is cancelled, and
    /// placeCheckpointEnd plays the closing sound.
    /// </summary>
    static private void placeCheckpointStart(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.cpPlaceStartS, pos, forward);

    }

    /// <summary>
    /// Uses a shorter fade (100) than the loop-ending methods, which pass 200.
    /// </summary>
    static private void placeCheckpointStop(ref PlayerScriptData localData)
    {
        sSoundInstanceFadeOut(localData.cpPlaceStartS, 100);
    }

    static private void placeCheckpointEnd(ref PlayerScriptData localData, ref Agent agent, Vec3 pos, Vec3 forward)
    {
        sSoundInstancePlay(localData.cpPlaceEndS, pos, forward);
    }

    /// <summary>
    /// Stops every one of the 34 handles but leaves walkTimer and ledgeTimer unchanged, so a later
    /// walk or ledge call continues from the stored timer values.
    /// </summary>
    static private void stopAll(ref PlayerScriptData localData)
    {
        sSoundInstanceStop(localData.boostS);
        sSoundInstanceStop(localData.boostStartS);
        sSoundInstanceStop(localData.boostEndS);
        sSoundInstanceStop(localData.boostChargeLoopS);

        sSoundInstanceStop(localData.boostFailS);
        sSoundInstanceStop(localData.walkS);

        sSoundInstanceStop(localData.dashS);
        sSoundInstanceStop(localData.landS);

        sSoundInstanceStop(localData.landHardS);
        sSoundInstanceStop(localData.airJumpS);

        sSoundInstanceStop(localData.damageProjectileS);
        sSoundInstanceStop(localData.damageShockS);
        sSoundInstanceStop(localData.damageShockExplosionS);
        sSoundInstanceStop(localData.damageExplosionS);

        sSoundInstanceStop(localData.kickOffS);
        sSoundInstanceStop(localData.slideLoopS);
        sSoundInstanceStop(localData.wallSlideLoopS);
        sSoundInstanceStop(localData.wallSlideS);

        sSoundInstanceStop(localData.heavyCollisionS);
        sSoundInstanceStop(localData.throwbackCollisionS);
        sSoundInstanceStop(localData.throwbackRiseS);
        sSoundInstanceStop(localData.airRecoverS);
        sSoundInstanceStop(localData.prepareJumpS);
        sSoundInstanceStop(localData.fallToEdgeS);
        sSoundInstanceStop(localData.ledgingS);
        sSoundInstanceStop(localData.grabEdgeS);
        sSoundInstanceStop(localData.climbEdgeS);
        sSoundInstanceStop(localData.kickOffEdgeS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.respawnS);

        sSoundInstanceStop(localData.getHpS);
        sSoundInstanceStop(localData.getEnergyS);

        sSoundInstanceStop(localData.cpPlaceStartS);
        sSoundInstanceStop(localData.cpPlaceEndS);
    }

    /// <summary>
    /// Runs the same stop call on each handle, in the same order as stopAll. The handle fields and
    /// timers in localData are left as they were.
    /// </summary>
    static private void destruct(ref PlayerScriptData localData)
    {
        sSoundInstanceStop(localData.boostS);
        sSoundInstanceStop(localData.boostStartS);
        sSoundInstanceStop(localData.boostEndS);
        sSoundInstanceStop(localData.boostChargeLoopS);

        sSoundInstanceStop(localData.boostFailS);
        sSoundInstanceStop(localData.walkS);

        sSoundInstanceStop(localData.dashS);
        sSoundInstanceStop(localData.landS);

        sSoundInstanceStop(localData.landHardS);
        sSoundInstanceStop(localData.airJumpS);

        sSoundInstanceStop(localData.damageProjectileS);
        sSoundInstanceStop(localData.damageShockS);
        sSoundInstanceStop(localData.damageShockExplosionS);
        sSoundInstanceStop(localData.damageExplosionS);

        sSoundInstanceStop(localData.kickOffS);
        sSoundInstanceStop(localData.slideLoopS);
        sSoundInstanceStop(localData.wallSlideLoopS);
        sSoundInstanceStop(localData.wallSlideS);

        sSoundInstanceStop(localData.heavyCollisionS);
        sSoundInstanceStop(localData.throwbackCollisionS);
        sSoundInstanceStop(localData.throwbackRiseS);
        sSoundInstanceStop(localData.airRecoverS);
        sSoundInstanceStop(localData.prepareJumpS);
        sSoundInstanceStop(localData.fallToEdgeS);
        sSoundInstanceStop(localData.ledgingS);
        sSoundInstanceStop(localData.grabEdgeS);
        sSoundInstanceStop(localData.climbEdgeS);
        sSoundInstanceStop(localData.kickOffEdgeS);
        sSoundInstanceStop(localData.deathS);
        sSoundInstanceStop(localData.respawnS);

        sSoundInstanceStop(localData.getHpS);
        sSoundInstanceStop(localData.getEnergyS);

        sSoundInstanceStop(localData.cpPlaceStartS);
        sSoundInstanceStop(localData.cpPlaceEndS);
    }
}
