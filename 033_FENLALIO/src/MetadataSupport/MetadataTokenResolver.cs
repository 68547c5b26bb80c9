/*
 * Resolves metadata tokens to runtime type and field handles against this class's own module. The
 * static constructor takes the first module of the assembly that defines this class and stores its
 * handle in CurrentModule, which ResolveTypeHandle and ResolveFieldHandle then use. The remaining
 * members are thin non-inlined wrappers over reflection calls and constant true or false results.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace MetadataSupport
{
	internal partial class MetadataTokenResolver
	{
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static RuntimeTypeHandle ResolveTypeHandle(int token)
		{
			// A token is only meaningful within the module that defines it, so resolution depends
			// on the module stored in CurrentModule.
			return MetadataTokenResolver.CurrentModule.GetRuntimeTypeHandleFromMetadataToken(token);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static RuntimeFieldHandle ResolveFieldHandle(int token)
		{
			return MetadataTokenResolver.CurrentModule.GetRuntimeFieldHandleFromMetadataToken(token);
		}

		/// <summary>
		/// The instance constructor hands the new object to OnInstanceCreated.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public MetadataTokenResolver()
		{
			OnInstanceCreated(this);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		static MetadataTokenResolver()
		{
			Module[] array = (Module[])GetModules(GetTypeFromHandle(typeof(MetadataTokenResolver).TypeHandle).Assembly);
			// array[0] is the first module returned by Assembly.GetModules, so a token from any
			// other module of a multi-module assembly would not resolve here.
			MetadataTokenResolver.CurrentModule = GetModuleHandle(array[0]);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool AlwaysTrue()
		{
			return true;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool AlwaysFalse()
		{
			return false;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static Type GetTypeFromHandle(RuntimeTypeHandle handle)
		{
			return Type.GetTypeFromHandle(handle);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetModules(object assembly)
		{
			return ((Assembly)assembly).GetModules();
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static ModuleHandle GetModuleHandle(object module)
		{
			return ((Module)module).ModuleHandle;
		}

		/// <summary>
		/// The static constructor sets this before any static member of the class can run, so both
		/// resolve methods always see it assigned.
		/// </summary>
		internal static ModuleHandle CurrentModule;
	}
}
