using System.Runtime.CompilerServices;

namespace RuntimeSupport
{
	/// <summary>
	/// The other half of RuntimeInitializer: OnInstanceCreated, which the instance constructor hands each
	/// new object to. The obfuscator runtime behind it is not part of this program;
	/// OnInstanceCreated keeps nothing and does nothing with the object.
	/// </summary>
	internal partial class RuntimeInitializer
	{
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static void OnInstanceCreated(object instance)
		{
		}
	}
}
