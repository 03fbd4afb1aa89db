/*
 * Plays two one-time voiced dialogue lines with subtitles: one when a player enters the trigger
 * and one when a player leaves it. init clears both flags in the per-instance struct and creates
 * both sound instances. onEnter and onExit each check for a player and their own flag, show a
 * localized subtitle page, play the matching sound and then set the flag.
 */
using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_X_GW
{
   [DllImport("__Internal")] static extern IntPtr sIsPlayer(IntPtr player);
   [DllImport("__Internal")] static extern bool sInteruptable(IntPtr player);
   [DllImport("__Internal")] static extern void sClearSubtitles();
   [DllImport("__Internal")] static extern void sAddSubtitlePage(string text, float time);
   [DllImport("__Internal")] static extern void sDisplaySubtitle();
   [DllImport("__Internal")] static extern void sHideSubtitle();
   [DllImport("__Internal")] static extern uint sHashString(string str);
   [DllImport("__Internal")] static extern bool sGameKeyExists(uint textKey);

   [DllImport("__Internal")] static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
   [DllImport("__Internal")] static extern void sSoundInstancePlay(IntPtr instanceId,[In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos,[In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

   [DllImport("__Internal")] static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

   [DllImport("__Internal")] static extern void sClearSubtitleBuffer();
   [DllImport("__Internal")] static extern void sSubtitleBufferAddLocaleText(uint index);
   [DllImport("__Internal")] static extern void sAddSubtitlePageFromBuffer(float time);

   public struct Vec3
   {
       public float x,y,z;
   }

   /// <summary>
   /// Each flag guards only its own line, and each sound handle is paired with one flag.
   /// </summary>
   public struct localInstanceData
   {
      public bool opened;
	  public bool opened2;
      public IntPtr voiceOverS; 
	  public IntPtr voiceOverS2; 
   };

   static int counter;

    /// <summary>
    /// Marshal.SizeOf gives the unmanaged layout size, padding included, not the managed size.
    /// </summary>
    static int getDataSize() { return Marshal.SizeOf(typeof(localInstanceData));}  

    static void init(ref localInstanceData data)
    {
        data.opened = false;
		data.opened2 = false;
		data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_07.cws");
		data.voiceOverS2 = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_09.cws");
    }

static void showSubtitles()
    {
        sClearSubtitles();
		sClearSubtitleBuffer();
		// Fills the buffer with locale entry 64 only and shows it as one page for 3.2 seconds;
		// showSubtitles2 differs only in using entry 69.
		sSubtitleBufferAddLocaleText(64);
		sAddSubtitlePageFromBuffer(3.2f);
        sDisplaySubtitle();
    }

static void showSubtitles2()
    {
        sClearSubtitles();
		sClearSubtitleBuffer();
		sSubtitleBufferAddLocaleText(69);
		sAddSubtitlePageFromBuffer(3.2f);
        sDisplaySubtitle();
    }

    static void onEnter(ref localInstanceData data,IntPtr entity)
    {
	  IntPtr player = sIsPlayer(entity);

        // A zero handle from sIsPlayer means the entity is not a player. Setting the flag
        // afterwards makes a second entry do nothing.
        if(!data.opened && player.ToInt64() != 0)
        { 
            showSubtitles();
			sPlayerPlayerDialogue(entity, data.voiceOverS);

            data.opened = true;
        }
    }

    static void onStay(ref localInstanceData data,IntPtr entity)
    {
    }

    static void onExit(ref localInstanceData data,IntPtr entity)
    {
	  IntPtr player = sIsPlayer(entity);

        // This check uses opened2 only, so the exit line plays even if the enter line never did.
        if(!data.opened2 && player.ToInt64() != 0)
        { 
            showSubtitles2();
			sPlayerPlayerDialogue(entity, data.voiceOverS2);

            data.opened2 = true;
        }
    }

}
