/*
 * Holds one static AxEWdraw control reference for the whole library to share.
 */
using System.Windows.Forms;
using AxEWDRAWLib;

namespace RevitEWDrawConversionLib
{
	internal sealed class PubModule
	{
		/// <summary>
		/// Null until assigned, since it has no initializer.
		/// </summary>
		public static AxEWdraw axEWDrawLib;
	}
}
