namespace HttpHelpers
{
	/// <summary>
	/// 请求方式
	/// </summary>
	public enum MethodType
	{
		/// <summary>
		/// 以GET方式请求
		/// </summary>
		GET = 0,
		/// <summary>
		/// 以POST方式请求
		/// </summary>
		POST = 1,
		/// <summary>
		/// 以PUT方式请求
		/// </summary>
		PUT = 2,
		/// <summary>
		/// 以DELETE方式请求
		/// </summary>
		DELETE = 3
	}
}
