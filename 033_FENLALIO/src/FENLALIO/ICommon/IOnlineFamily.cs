/*
 * Declares the online library contract: list the user's directories, page through files under a
 * parent directory by keyword, look up a file's details, and download a file to a local path.
 */
using System.Collections.Generic;
using FENLALIO.Model;
using HttpHelpers;

namespace FENLALIO.ICommon
{
	/// <summary>
	/// 在线资料库---接口
	/// </summary>
	internal interface IOnlineFamily
	{
		List<FileDirectory> GetUserDirectoryList();

		FilePage GetFileDirectoryList(string keyWord, string fileDirectoryParentID, int currentPage = 1, int pageSize = 20, params object[] param);

		bool DownloadFile(string fileId, string fileSave);

		FileDetail GetDownloadFileInfo(string fileID);
	}
}
