/// <summary>
/// Shows an image tip about chaining dashes while the player is inside a trigger, and fades it out
/// when the player leaves. Each enter, stay and exit callback first asks sIsPlayer about the entity
/// and does nothing unless it returns nonzero. Each instance keeps its own localInstanceData block;
/// getDataSize reports its size and init sets its starting value.
/// </summary>
internal class Tip_DashRepeat {
	[System.Runtime.InteropServices.DllImport ("__Internal", EntryPoint="sIsPlayer")]
	static extern System.IntPtr sIsPlayer (System.IntPtr player);
	[System.Runtime.InteropServices.DllImport ("__Internal", EntryPoint="sDisplayText")]
	static extern void sDisplayText (string imgPath, string text, float time);
	[System.Runtime.InteropServices.DllImport ("__Internal", EntryPoint="sFadeOutText")]
	static extern void sFadeOutText (float time);
	[System.Runtime.InteropServices.DllImport ("__Internal", EntryPoint="sGetGameTime")]
	static extern float sGetGameTime ();
	public struct localInstanceData {
		public float startTime;
	}
	static int getDataSize () { return System.Runtime.InteropServices.Marshal.SizeOf(typeof(localInstanceData)); }
	static void init (ref localInstanceData data) {
		// No shown code changes startTime, so onStay's elapsed time is game time plus one, e.g. 11
		// at game time 10.
		data.startTime = -1;
	}
	static void displayTip (float time, ref localInstanceData data, float displayTime) {
		sDisplayText ("Tip_Dash2.dds", "Dash mid-Dash to chain Dashes", displayTime);
	}
	static void onEnter (ref localInstanceData data, System.IntPtr entity) {
		if (sIsPlayer(entity).ToInt64() != 0) {//Is player
			// On entry the tip is passed a display time of 0.5; onStay then passes 0 on each call.
			displayTip (data.startTime, ref data, 0.5f);
		}
	}
	static void onStay (ref localInstanceData data, System.IntPtr entity) {
		if (sIsPlayer(entity).ToInt64() != 0) {//Is player
			float time = sGetGameTime () - data.startTime;
			displayTip (time, ref data, 0);
		}
	}
	static void onExit (ref localInstanceData data, System.IntPtr entity) {
		if (sIsPlayer(entity).ToInt64() != 0) {//Is player
			// The 0.5 fade time matches the display time passed on entry.
			sFadeOutText (0.5f);
		}
	}
}
