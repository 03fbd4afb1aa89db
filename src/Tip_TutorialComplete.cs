/*
 * Shows a fixed tutorial-complete tip while the player stays in a trigger and fades it out when
 * they leave, using native host calls for the player check, the text and the game time;
 * per-instance state is a struct whose byte size getDataSize reports.
 */
using System;
using System.Runtime.InteropServices;

internal class Tip_TutorialComplete {
  public struct localInstanceData {
    public float startTime;
  }

  [DllImport("__Internal")]
  extern static IntPtr sIsPlayer(IntPtr player);

  [DllImport("__Internal")]
  extern static void sDisplayText(string imgPath, string text, float time);

  [DllImport("__Internal")]
  extern static void sFadeOutText(float time);

  [DllImport("__Internal")]
  extern static float sGetGameTime();

  static int getDataSize() {
    return Marshal.SizeOf(typeof(localInstanceData));
  }

  static void init(ref localInstanceData data) {
    data.startTime = -1;
  }

  static void displayTip(float time, ref localInstanceData data, float displayTime) {
    sDisplayText("Tip_Experiment.dds", "Well done! Now you should be all set to play Cloudbuilt!", displayTime);
  }

  static void onEnter(ref localInstanceData data, IntPtr entity) {
    // A nonzero result from sIsPlayer counts as the player; a zero result makes the handler do
    // nothing.
    if (sIsPlayer(entity).ToInt64() != 0) {
      displayTip(data.startTime, ref data, 0.5f);
    }
  }

  static void onStay(ref localInstanceData data, IntPtr entity) {
    if (sIsPlayer(entity).ToInt64() != 0) {
      float time = sGetGameTime() - data.startTime;
      // Each stay call shows the tip again with a display time of 0.
      displayTip(time, ref data, 0);
    }
  }

  static void onExit(ref localInstanceData data, IntPtr entity) {
    if (sIsPlayer(entity).ToInt64() != 0) {
      sFadeOutText(0.5f);
    }
  }
}
