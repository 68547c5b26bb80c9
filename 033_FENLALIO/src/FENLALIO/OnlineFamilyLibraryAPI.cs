using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using FENLALIO.Model.FiveDAPIModel;
using HttpHelpers;
using Newtonsoft.Json;

namespace FENLALIO
{
    /// <summary>
    /// 在线族库接口: client of the organisation's online family library. ExchangeToken trades the
    /// account token (UcSysAPI) for a library token and the user's organisation; every other call then
    /// goes out with "Authorization: Bearer" + that token. Calls are POSTs of their values as JSON to
    /// base address + "/api/FamilyLibrary/" + the method's name (an added family goes as a form with its
    /// two files, a download is a GET); replies are the Status/Message/Data models of
    /// Model.FiveDAPIModel, Status 200 when the server did what was asked. Any other reply, or none,
    /// gives Nothing, False or an empty text.
    /// </summary>
    public sealed class OnlineFamilyLibraryAPI
    {
        /// <summary>Status of a reply that did what was asked</summary>
        private const int StatusOK = 200;

        private readonly string _baseUrl;
        private string _token;

        public OnlineFamilyLibraryAPI(string url)
        {
            _baseUrl = (url ?? "").TrimEnd('/');
        }

        public bool IsTokenID
        {
            get { return !string.IsNullOrEmpty(_token); }
        }

        /// <summary>The organisation of the signed-in user (set by ExchangeToken)</summary>
        public string CurreOrgID { get; private set; }

        /// <summary>The signed-in user (set by ExchangeToken)</summary>
        public ExchangeToken_UserInfo CurreUser { get; private set; }

        #region 登录

        public bool ExchangeToken(string tokenId, string phone)
        {
            var reply = Post<ExchangeTokenModel>("ExchangeToken", new { token = tokenId, phone = phone });
            if (reply == null || reply.Data == null)
                return false;
            _token = reply.Data.token;
            CurreUser = reply.Data.userInfo;
            CurreOrgID = CurreUser?.OrgUsers?.Select(x => x.Organization_ID).FirstOrDefault()
                ?? CurreUser?.SysUserOrgInfoDtos?.Select(x => x.Org_ID).FirstOrDefault();
            return true;
        }

        /// <summary>The user's department in the current organisation; empty when the server gives none.</summary>
        public string GetDepartmentName()
        {
            var reply = Post<PermissionModel>("GetPermission", new { Organization_ID = CurreOrgID });
            var relations = reply?.Data?.Relations;
            if (relations == null)
                return string.Empty;
            var relation = relations.FirstOrDefault(x => x.Organization_ID.HasValue && x.Organization_ID.ToString() == CurreOrgID)
                ?? relations.FirstOrDefault();
            return relation?.DepartmentName ?? string.Empty;
        }

        #endregion

        #region 目录

        public List<CategoryDirectoryInfo> GetCategoryDirectory(string orgID, string name, int pageIndex, int pageSize, string sortField)
        {
            return Post<CategoryDirectoryModel>("GetCategoryDirectory", new { Organization_ID = orgID, Name = name, PageIndex = pageIndex, PageSize = pageSize, SortField = sortField })?.Data?.List;
        }

        public CategoryDirectoryInfo AddCategoryDirectory(string orgID, string name, string parentID)
        {
            return Post<CategoryDirectoryDataModel>("AddCategoryDirectory", new { Organization_ID = orgID, Name = name, ParentID = parentID })?.Data;
        }

        public bool UpdateCategoryDirectory(string orgID, string id, string name, string parentID)
        {
            return Post<CategoryDirectoryCommonModel>("UpdateCategoryDirectory", new { Organization_ID = orgID, ID = id, Name = name, ParentID = parentID }) != null;
        }

        public bool UpdateSortCategoryDirectory(string orgID, string id, int sort)
        {
            return Post<CategoryDirectoryCommonModel>("UpdateSortCategoryDirectory", new { Organization_ID = orgID, ID = id, Sort = sort }) != null;
        }

        public bool DeleCategoryDirectory(string orgID, string id)
        {
            return Post<CategoryDirectoryCommonModel>("DeleCategoryDirectory", new { Organization_ID = orgID, ID = id }) != null;
        }

        #endregion

        #region 族文件

        /// <summary>One page of a folder's families whose name holds findName.</summary>
        public FamilyLibraryFileListData GetDirectoryFamilyLibraryFile(string orgID, string categoryID, string findName, int pageIndex, int pageSize)
        {
            return Post<FamilyLibraryFileList>("GetDirectoryFamilyLibraryFile", new { Organization_ID = orgID, CategoryID = categoryID, Name = findName, PageIndex = pageIndex, PageSize = pageSize })?.Data;
        }

        /// <summary>One page of the families a user uploaded, by audit status and folder.</summary>
        public FamilyLibraryFileListData GetCreateUserFamilyLibraryFile(string orgID, string userName, int auditStatus, string categoryID, int pageIndex, int pageSize, string sortField)
        {
            return Post<FamilyLibraryFileList>("GetCreateUserFamilyLibraryFile", new { Organization_ID = orgID, UserName = userName, AuditStatus = auditStatus, CategoryID = categoryID, PageIndex = pageIndex, PageSize = pageSize, SortField = sortField })?.Data;
        }

        /// <summary>One page of all the organisation's families (the reviewers' list).</summary>
        public FamilyLibraryFileListData GetAllFamilyLibraryFile(string orgID, string name, int pageIndex, int pageSize, string sortField)
        {
            return Post<FamilyLibraryFileList>("GetAllFamilyLibraryFile", new { Organization_ID = orgID, Name = name, PageIndex = pageIndex, PageSize = pageSize, SortField = sortField })?.Data;
        }

        /// <summary>The ID of the file a family's attachment refers to; empty when the server gives none.</summary>
        public string GetFamilyLibraryFileByAnnexFileId(string orgID, string id)
        {
            return Convert.ToString(Post<CategoryDirectoryCommonModel>("GetFamilyLibraryFileByAnnexFileId", new { Organization_ID = orgID, ID = id })?.Data) ?? string.Empty;
        }

        /// <summary>Uploads a new family (its .rfa and picture) for review; Nothing when refused.</summary>
        public FamilyLibraryFileInfo AddFamilyLibraryFileAndAuditStatus(string orgID, FamilyLibraryFileInfoPostModel family)
        {
            var upload = new MultipleUploadParameter
            {
                Encoding = Encoding.UTF8,
                PostParameters = new Dictionary<string, string>
                {
                    { "Organization_ID", orgID }, { "ID", family.ID.ToString() }, { "Name", family.Name },
                    { "CategoryID", family.CategoryID.ToString() }, { "DimensionMarking", family.DimensionMarking },
                    { "Material", family.Material }, { "IdentifyingData", family.IdentifyingData },
                    { "Other", family.Other }, { "RevitVersion", family.RevitVersion }
                },
                FileList = new List<UploadFileInfo>()
            };
            foreach (var file in new[] { Tuple.Create("AnnexFile", family.AnnexFilePath), Tuple.Create("PictureAnnexFile", family.PictureAnnexFilePath) })
                if (!string.IsNullOrEmpty(file.Item2) && File.Exists(file.Item2))
                    upload.FileList.Add(new UploadFileInfo(file.Item1, file.Item2) { FileNameValue = Path.GetFileName(file.Item2) });
            RequestResult result;
            try
            {
                result = HttpHelperClient.HttpHelperClientInstance.MultipleUploadFile(Url("AddFamilyLibraryFileAndAuditStatus"), Heads(), upload);
            }
            catch (Exception)
            {
                return null;
            }
            return Read<FamilyLibraryFileModel>(result)?.Data;
        }

        public bool UpdateFamilyLibraryFile_AuditStatusCategory(string orgID, string id, int auditStatus, string categoryID)
        {
            return Post<CategoryDirectoryCommonModel>("UpdateFamilyLibraryFile_AuditStatusCategory", new { Organization_ID = orgID, ID = id, AuditStatus = auditStatus, CategoryID = categoryID }) != null;
        }

        /// <summary>ids: the families' IDs as a list, for example "['a','b']"</summary>
        public bool BatchUpdateAuditStatusFamilyLibraryFile(string orgID, int auditStatus, string ids)
        {
            return Post<CategoryDirectoryCommonModel>("BatchUpdateAuditStatusFamilyLibraryFile", new { Organization_ID = orgID, AuditStatus = auditStatus, IDs = ids }) != null;
        }

        public bool BatchUpdateCategoryIDFamilyLibraryFile(string orgID, string categoryID, string ids)
        {
            return Post<CategoryDirectoryCommonModel>("BatchUpdateCategoryIDFamilyLibraryFile", new { Organization_ID = orgID, CategoryID = categoryID, IDs = ids }) != null;
        }

        public bool DeleFamilyLibraryFile(string orgID, string id)
        {
            return Post<CategoryDirectoryCommonModel>("DeleFamilyLibraryFile", new { Organization_ID = orgID, ID = id }) != null;
        }

        /// <summary>Saves a stored file (by its ID) to filePath.</summary>
        public bool DownloadFile(string fileID, string filePath)
        {
            if (!IsTokenID)
                return false;
            try
            {
                var result = HttpHelperClient.HttpHelperClientInstance.DowloadFile(Url("DownloadFile") + "?ID=" + Uri.EscapeDataString(fileID ?? ""), filePath, Heads());
                return result != null && result.IsSuccess;
            }
            catch (Exception)
            {
                return false;
            }
        }

        #endregion

        private string Url(string method)
        {
            return _baseUrl + "/api/FamilyLibrary/" + method;
        }

        private Dictionary<string, string> Heads()
        {
            return new Dictionary<string, string> { { "Authorization", "Bearer " + _token } };
        }

        /// <summary>
        /// One call; Nothing unless the reply's Status is 200. Only ExchangeToken goes out without a
        /// library token.
        /// </summary>
        private T Post<T>(string method, object values) where T : class
        {
            if (!IsTokenID && method != "ExchangeToken")
                return null;
            try
            {
                return Read<T>(HttpHelperClient.HttpHelperClientInstance.Request_Body_Json(Url(method), Heads(), JsonConvert.SerializeObject(values)));
            }
            catch (Exception)
            {
                return null;
            }
        }

        private static T Read<T>(RequestResult result) where T : class
        {
            if (result == null || !result.IsSuccess || string.IsNullOrEmpty(result.Result))
                return null;
            try
            {
                var status = JsonConvert.DeserializeObject<CategoryDirectoryCommonModel>(result.Result);
                return status != null && status.Status == StatusOK ? JsonConvert.DeserializeObject<T>(result.Result) : null;
            }
            catch (JsonException)
            {
                return null;
            }
        }
    }
}
