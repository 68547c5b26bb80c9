/*
 * Holds a project document's settings: province, document pattern, bill and quota standard tags,
 * and the ventilation standard in use. The setters reject the undefined province and the None
 * pattern, and the tag setters accept a value only if the regex matches and its "A" group names a
 * province.
 */
using System;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.BaseData
{
  /// <summary>
  /// 工程文档属性参数类
  /// </summary>
  public class ProjectDocumentArgs
  {
    /// <summary>
    /// 获取或设置文档适用的省份
    /// </summary>
    public Province Province
    {
      get
      {
        return _province;
      }
      set
      {
        // The undefined province cannot be set; the default is 全国.
        if (value == Province.未定义)
          throw new Exception("省份不能为“Province.未定义”！");
        _province = value;
      }
    }

    /// <summary>
    /// 获取或设置文档模式
    /// </summary>
    /// <exception cref="Exception">设置模式为“ProjectDocumentPattern.None”将引发异常</exception>
    public virtual ProjectDocumentPattern Pattern
    {
      get
      {
        return _pattern;
      }
      set
      {
        if (value == ProjectDocumentPattern.None)
          throw new Exception("属性值不能为“ProjectDocumentPattern.None”！");
        _pattern = value;
      }
    }

    /// <summary>
    /// 获取或设置工程清单规范
    /// </summary>
    /// <remarks>取值如: 广东(2010)</remarks>
    public string BillTag
    {
      get
      {
        return _billTag;
      }
      set
      {
        // The value is trimmed before checking, and an empty result clears the tag instead of
        // throwing.
        value = value.Trim();
        if (string.IsNullOrEmpty(value))
        {
          _billTag = "";
          return;
        }
        // A tag is accepted only when the regex matches and the text in group "A" contains the
        // name of a Province member; otherwise an exception is thrown and the old value is kept.
        Match m = AzRegex.RgxBillQuota1.Match(value);
        if (m.Success && GetProvince(m.Groups["A"].Value) != Province.未定义)
          _billTag = value;
        else
          throw new Exception("清单规范格式输入有误，格式如：全国(2013)！");
      }
    }


    /// <summary>
    /// 获取或设置工程定额规范
    /// </summary>
    /// <remarks>取值如: 广东(2010)</remarks>
    public string QuotaTag
    {
      get
      {
        return _quotaTag;
      }
      set
      {
        value = value.Trim();
        if (string.IsNullOrEmpty(value))
        {
          _quotaTag = "";
          return;
        }
        Match m = AzRegex.RgxBillQuota1.Match(value);
        if (m.Success && GetProvince(m.Groups["A"].Value) != Province.未定义)
          _quotaTag = value;
        else
          throw new Exception("定额规范格式输入有误，格式如：福建(2017)！");
      }
    }

    /// <summary>
    /// 获取或设置采用规范
    /// </summary>
    public VentilationAccept VentilationAccept
    {
      get;set;
    }

    /// <summary>
    /// The bill tag starts as "全国(2013)" and the quota tag starts empty.
    /// </summary>
    private string _billTag = "全国(2013)";

    private string _quotaTag = "";

    private Province _province = Province.全国;

    private ProjectDocumentPattern _pattern = ProjectDocumentPattern.AzBIM;

    /// <summary>
    /// 构造函数
    /// </summary>
    public ProjectDocumentArgs() {
      // The constructor sets the pattern and the ventilation standard, so a new instance never
      // holds None.
      _pattern = ProjectDocumentPattern.AzBIM;
      VentilationAccept = VentilationAccept.GB50243_2016;
    }


    /// <summary>
    /// Returns the first Province member, in declaration order, whose name appears in strValue, or
    /// 未定义 if none does; for example, "全国" contains the name 全国 and so gives Province.全国.
    /// </summary>
    private Province GetProvince(string strValue)
    {
      Province prov = Province.未定义;
      foreach (string val in Enum.GetNames(typeof(Province)))
      {
        if (strValue.Contains(val))
        {
          Enum.TryParse<Province>(val, out prov);
          break;
        }
      }
      return prov;
    }
  }
}
