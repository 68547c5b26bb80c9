/*
 * Fills the static fields of a type chosen by metadata token with delegates. Each field is bound
 * to a method resolved from that field's own token.
 */
using System;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Reflection.Emit;

namespace AxEWDRAWLib {
    internal class DelegateFieldBinder {
        internal static Module manifestModule;

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void BindDelegateFields(int typemdt) {
            // 0x2000000 is the TypeDef table prefix, so typemdt 5 resolves token 0x02000005. For a
            // field token 0x04000003, adding 0x6000000 gives 0x0A000003, a MemberRef token.
            Type type = DelegateFieldBinder.manifestModule.ResolveType(0x2000000 + typemdt);
            foreach (FieldInfo fieldInfo in type.GetFields()) {
                MethodInfo methodInfo = (MethodInfo) DelegateFieldBinder.manifestModule.ResolveMethod(fieldInfo.MetadataToken + 0x6000000);
                fieldInfo.SetValue(null, Delegate.CreateDelegate(type, methodInfo));
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public DelegateFieldBinder() {
        }

        /// <summary>
        /// Sets manifestModule before any BindDelegateFields call can read it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        static DelegateFieldBinder() {
            DelegateFieldBinder.manifestModule = typeof(DelegateFieldBinder).Assembly.ManifestModule;
        }
        internal delegate void ObjectCallback(object o);
    }

}
