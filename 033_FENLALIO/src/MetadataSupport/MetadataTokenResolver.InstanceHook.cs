using System.Runtime.CompilerServices;

namespace MetadataSupport
{
	/// <summary>
	/// The other half of MetadataTokenResolver: OnInstanceCreated, which the instance constructor hands each
	/// new object to. The obfuscator runtime behind it is not part of this program;
	/// OnInstanceCreated keeps nothing and does nothing with the object.
	/// </summary>
	internal partial class MetadataTokenResolver
	{
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static void OnInstanceCreated(object instance)
		{
		}
	}
}
