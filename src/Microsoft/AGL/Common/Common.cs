/*
 * Shared definitions for the drawing interop layer: stream command codes, a two-value unsigned
 * boolean, two delegate shapes for calling a method by name on a type or target, and the PAL_ERROR
 * result codes that callers test with pe >= 0.
 */
namespace Microsoft.AGL.Common {
	using System;
	using System.Reflection;

	internal enum AGL_STREAMCMD : int {
		READ	= 0,
		WRITE	= 1,
		SEEK	= 2,
	}

	internal enum BOOL : uint {
		fFalse	= 0,
		fTrue	= 1,
	}

	internal delegate object MethodCallerHandler(Type type, object target, string functionname, BindingFlags flags, object[] parameters);

	internal delegate object MethodCallerHandler2(Type type, object target, string functionname, Type[] types, object[] parameters);

	/// <summary>
	/// Several names share one value: 0 reads as Success, NotHandled or Empty, and 0x1001 as
	/// Handled, False or NotEmpty. Every failure has the top bit set, so it is negative as an int.
	/// </summary>
	internal enum PAL_ERROR : int {
		Success			= 0,
		NotHandled		= 0,
		Handled			= 0x1001,
		False			= 0x1001,
		NYI				= unchecked((int)0x80000008),
		Empty			= 0,
		NotEmpty		= 0x1001,
		Failed			= unchecked((int)0x80000000),
		OOM				= unchecked((int)0x80000001),
		InvalidHandle	= unchecked((int)0x80000003),
		BadParam		= unchecked((int)0x80000006),
		Unimplemented	= unchecked((int)0x80000008),
		InvalidThreadId	= unchecked((int)0x80002000),
	}
}
