/*
 * Defines the HTTP access contract: parameters sent as query or form fields, as a JSON body or as
 * form-data, file upload with or without form fields, and file download to disk (sync or async) or
 * into a byte array. Most calls return a RequestResult. Request_Params defaults to GET, and the
 * body and upload methods default to POST. GetIP returns a plain string.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using HttpHelpers;

namespace HttpHelpers.ICommon
{
	/// <summary>
	/// Http请求访问器
	/// </summary>
	internal interface IHttpHelperBasics
	{
		/// <summary>
		/// 以表单的形式传递参数
		/// </summary>
		RequestResult Request_Params(string url, Dictionary<string, string> heads, Dictionary<string, object> dicParams, MethodType method = MethodType.GET);

		/// <summary>
		/// 以Body的形式提交json参数
		/// </summary>
		RequestResult Request_Body_Json(string url, Dictionary<string, string> heads, string bodyJosn, MethodType method = MethodType.POST);

		/// <summary>
		/// 以Body的形式提交FormData参数
		/// </summary>
		RequestResult Request_Body_FormData(string url, Dictionary<string, string> heads, Dictionary<string, object> dic, MethodType method = MethodType.POST);

		/// <summary>
		/// Unlike the other request methods, this returns nothing and hands its RequestResult to
		/// the callback, so callers must handle success or failure there.
		/// </summary>
		void UploadFile(string url, string filePath, Action<RequestResult> callback);

		/// <summary>
		/// 同时上传文件和表单数据
		/// </summary>
		RequestResult MultipleUploadFile(string url, Dictionary<string, string> heads, MultipleUploadParameter uploadModel, MethodType method = MethodType.POST);

		/// <summary>
		/// 异步下载文件到指定目录
		/// </summary>
		Task<RequestResult> DowloadFile_Task(string url, string filePath);

		/// <summary>
		/// 同步下载文件
		/// </summary>
		RequestResult DowloadFile(string url, string filePath);

		/// <summary>
		/// 下载文件并返回用字节数组存放的文件
		/// </summary>
		RequestResult DowloadFile(string url, out byte[] fileBytes);

		/// <summary>
		/// //获取本机的外网地址
		/// </summary>
		string GetIP();
	}
}
