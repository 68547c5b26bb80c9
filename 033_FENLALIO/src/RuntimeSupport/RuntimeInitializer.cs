/*
 * The static constructor calls vJiGl01UUJfXfNWas3.DyyVDbaRvM1YfIq9il.vEB6drODu once, and the empty
 * Touch method is a cheap way to make that happen.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace RuntimeSupport
{
	internal partial class RuntimeInitializer
	{
		/// <summary>
		/// Calling this forces the static constructor to run first if it has not already, because
		/// the class declares an explicit static constructor.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void Touch()
		{
		}

		/// <summary>
		/// The instance constructor hands the new object to OnInstanceCreated.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public RuntimeInitializer()
		{
			OnInstanceCreated(this);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		static RuntimeInitializer()
		{
			vJiGl01UUJfXfNWas3.DyyVDbaRvM1YfIq9il.vEB6drODu();
		}

		private static bool state;
	}
}
