/*
 * Builds UserInfo records for new or renewed users and returns each one as the string from its
 * Encrypt method. The renewal entry points decode an existing record with
 * RegisterUserInfo.ParseString, keep its start date Ptim, and push its end date Vtim forward by a
 * number of days. The specialty list goes through ConvertMoreSpeText along the way. The
 * initial-content entry points start both dates at today and use the default specialty list. No
 * state is kept between calls, and each method reads DateTime.Now itself.
 */
using System;
using System.Collections.Generic;
using FENLALIO.Model;

namespace FENLALIO.APICode
{
    internal sealed class UserInfoAccess
    {
        /// <summary>
        /// Works out the renewed dates from the decoded record. Example: Ptim Jan 1, Vtim Mar 1 of
        /// a non-leap year still ahead, days 30 gives Exprmord 59 + 30 = 89 and a new Vtim of Mar
        /// 31. A blank strInfo starts both dates at now, so Exprmord is just days.
        /// </summary>
        private UserInfo RenewalUserInfo(string strInfo, IList<SpecialtyType> list, int days, DateTime moreTime)
        {
            var result = new UserInfo();


            DateTime ptim;
            DateTime vtim;
            if (!string.IsNullOrWhiteSpace(strInfo))
            {
                var usr = new Common.RegisterUserInfo();
                Common.RegisterUserInfo.ParseString(strInfo, ref usr);
                ptim = usr.Ptim;
                vtim = usr.Vtim;
                // A record whose end date is already past is extended from now, so the lapsed days
                // are not credited back; Vtim keeps its time of day, while Ptim is truncated to
                // its date below.
                if (usr.Vtim.Date < DateTime.Now.Date)
                    vtim = DateTime.Now;
                
            }
            else
            {
                vtim = ptim = DateTime.Now;
            }
            // When the two dates are equal, as in the blank-input branch, the span is zero and
            // only the new days count; otherwise the existing span is added to them.
            result.Exprmord = vtim == ptim ? days : (vtim - ptim).Days + days;
            result.ProductSpecial = Common.RegisterUserInfo.ConvertMoreSpeText(list, moreTime, days, false, ptim.Date);
            result.Ptim = ptim.Date;
            result.Vtim = vtim.AddDays(days);
            return result;
        }


        /// <summary>
        /// Ignores any existing record and builds a fresh one starting today.
        /// </summary>
        private UserInfo RenewalUserInfo(IList<SpecialtyType> list, int days, DateTime moreTime)
        {
            return InitialUserInfo(moreTime, days, list);
        }
        /// <summary>
        /// 判断用户权限，续期返回UserInfo形到CC
        /// </summary>
        /// <param name="CommunicationKeyID">通讯ID</param>
        /// <param name="strInfo">UserInfo的序列化字符串</param>
        /// <param name="list">更新的规则库信息</param>
        /// <param name="days">更新规则库的天数</param>
        /// <param name="result">1表示更新成功，2表示通讯ID不匹配</param>
        /// <returns>更新规则库到CC的UserInfo字符串</returns>
        public string RenewalUserContent(string CommunicationKeyID, string strPayProductSpecialJson, string strInfo, int days, out int result,out string strDate)
        {
            
            // result starts as errValFail and is changed here only to errNotFound for a missing or
            // empty list; strDate is always returned empty.
            result = (int)Common.ErrorHelper.UCSYSErrCodeList.ErrorEnum.errValFail;
            strDate = string.Empty;

            var js = new System.Web.Script.Serialization.JavaScriptSerializer();
            // The specialty list comes in as JSON text and is parsed with JavaScriptSerializer.
            IList<SpecialtyType> list = js.Deserialize<IList<SpecialtyType>>(strPayProductSpecialJson);
            // Without at least one specialty no record is built and an empty string is returned.
            if (list==null||list.Count < 1)
            {
                result = (int)Common.ErrorHelper.UCSYSErrCodeList.ErrorEnum.errNotFound;
                return string.Empty;
            }
         
            var userinfo = RenewalUserInfo(strInfo, list, days, DateTime.Now);

            return userinfo.Encrypt();
        }
        /// <summary>
        /// /生成一个UserInfo续期字序列化
        /// </summary>
        /// <param name="strInfo">UserInfo序列化应用DES加密后</param>
        /// <returns>UserInfo序列化</returns>
        public string RenewalUserContent(string strInfo, IList<SpecialtyType> list, int days)
        {
            // Unlike the private renewal method, this overload refuses a blank record and returns
            // an empty string instead of starting fresh.
            if (string.IsNullOrEmpty(strInfo))
                return string.Empty;

            var userinfo = RenewalUserInfo(strInfo, list, days, DateTime.Now);
            return userinfo.Encrypt();
        }
        /// <summary>
        /// /生成一个UserInfo续期字序列化--特殊
        /// </summary>
        /// <param name="strInfo">UserInfo序列化应用DES加密后</param>
        /// <returns>UserInfo序列化</returns>
        public string RenewalAllSpecialtyUserContent(string strInfo, int days)
        {
            if (string.IsNullOrEmpty(strInfo))
                return string.Empty;

            // Renews against the full specialty list from GetSpecialtyTypeList instead of a list
            // chosen by the caller.
            var list = Common.RegisterUserInfo.GetSpecialtyTypeList();
            var userinfo = RenewalUserInfo(strInfo, list, days, DateTime.Now);
            return userinfo.Encrypt();
        }

        /// <summary>
        /// 创建一个UserInfo对象
        /// </summary>
        /// <param name="days"></param>
        /// <param name="moreTime">带有时分秒的时间</param>
        /// <returns></returns>
        internal string InitialUserContent(string strInfo, DateTime moreTime,int days = 5)
        {
            // Builds a new record from the default specialty list, by default for 5 days.
            var list =Common.RegisterUserInfo.GetDefaultSpecialtyTypeList();
            return InitialUserContent(list,moreTime, days);
        }

        internal string InitialUserContent( DateTime moreTime, int days)
        {
            var list = Common.RegisterUserInfo.GetDefaultSpecialtyTypeList();
            return InitialUserContent(list, moreTime, days);
        }

        /// <summary>
        /// 创建一个UserInfo对象
        /// </summary>
        /// <param name="days"></param>
        /// <returns></returns>
        internal string InitialUserContent(IList<SpecialtyType> list, DateTime moreTime, int days)
        {
            var result = InitialUserInfo(moreTime, days, list);
            return result.Encrypt();
        }

        /// <summary>
        /// Starts at today's midnight. Example: days 5 gives Exprmord 5 and a Vtim five days after
        /// today at midnight. moreTime, which carries a time of day, is used only by
        /// ConvertMoreSpeText.
        /// </summary>
        private UserInfo InitialUserInfo(DateTime moreTime,int days, IList<SpecialtyType> list)
        {
            var result = new UserInfo();
            result.Exprmord = days;
            result.ProductSpecial = Common.RegisterUserInfo.ConvertMoreSpeText(list,moreTime,days, false, DateTime.Now.Date);
            result.Ptim = DateTime.Now.Date;
            result.Vtim = result.Ptim.AddDays(days);
            return result;
        }

    }
}
