/*
 * Holds precompiled regular expressions, each created once when the type initializes and exposed
 * through a read-only static property, so every caller shares the same instance. The patterns
 * parse bracketed property references, Max/Min calls, brace-delimited conditions, length and
 * diameter tokens, width×height sizes, duct, pipe, cable and tray specifications, and numeric
 * ranges. Callers read the extracted parts from the named groups A to E.
 */
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D {
    public static class AzRegex {
        /// <summary>
        /// Not anchored, so Matches returns every bracketed token in a string; a token may hold no
        /// comma or nested bracket.
        /// </summary>
        private static readonly Regex _rgxPropertyFormat = new Regex(@"\[[^,\[\]]+\]");
        public static Regex RgxPropertyFormat {
            get { return _rgxPropertyFormat; }
        }
        /// <summary>
        /// Anchored at both ends, so "[A]+[B]*[C]" matches but "[A]+2" or "[A] + [B]" does not.
        /// </summary>
        private static readonly Regex _rgxSimplePropertyExpression = new Regex(@"^\[[^,\[\]]+\]([\+\-\*/]\[[^,\[\]]+\])*$");
        public static Regex RgxSimplePropertyExpression {
            get { return _rgxSimplePropertyExpression; }
        }
        /// <summary>
        /// Group A takes Max or Min in any letter case. The first argument must be a bracketed
        /// token and at least one more must follow; later arguments may contain commas. Only the
        /// start is anchored, so text after the closing parenthesis is ignored.
        /// </summary>
        private static readonly Regex _rgxMinMaxPropertyExpression = new Regex(@"^(?<A>[Mm](([Aa][Xx])|([Ii][Nn])))\(\[[^,\[\]]+\](,\[[^\[\]]+\]){1,}\)");
        public static Regex RgxMinMaxPropertyExpression {
            get { return _rgxMinMaxPropertyExpression; }
        }
        private static readonly Regex _rgxConditionFormat = new Regex(@"\{[^\{\}]+\}");
        internal static Regex RgxConditionFormat {
            get { return _rgxConditionFormat; }
        }

        /// <summary>
        /// The equals sign is required here, unlike in the diameter patterns: "L=1200.5" matches,
        /// "L1200" does not.
        /// </summary>
        private static readonly Regex _rgxLength = new Regex(@"[lL]=\d+(\.\d+)?");
        public static Regex RgxLength {
            get { return _rgxLength; }
        }

        /// <summary>
        /// The prefix is d or D with an optional e/E/n/N, or φ/Φ, and the equals sign is optional,
        /// so "DN100", "De=110" and "φ25" all match.
        /// </summary>
        private static readonly Regex _rgxDiameter = new Regex(@"(([dD][eEnN]?)|[φΦ])=?\d+(\.\d+)?");
        public static Regex RgxDiameter {
            get { return _rgxDiameter; }
        }

        /// <summary>
        /// For "DN100", group A is "100".
        /// </summary>
        private static readonly Regex _rgxDiameter2 = new Regex(@"(([dD][eEnN]?)|[φΦ])=?(?<A>\d+(\.\d+)?)");
        public static Regex RgxDiameter2 {
            get { return _rgxDiameter2; }
        }

        /// <summary>
        /// A run of CJK ideographs, an optional single digit, then an optional parenthesised part
        /// that holds no nested parenthesis or + * - sign.
        /// </summary>
        private static readonly Regex _rgxPropertyName = new Regex(@"[\u4e00-\u9fa5]+\d?(\([^\(\)\+\*-]+\))?");
        public static Regex RgxPropertyName {
            get { return _rgxPropertyName; }
        }

        private static readonly Regex _rgxRectangularCrossSectionSize = new Regex(@"\d+(\.\d+)?[×\*xX]\d+(\.\d+)?");
        public static Regex RgxRectangularCrossSectionSize {
            get { return _rgxRectangularCrossSectionSize; }
        }

        /// <summary>
        /// For "400×200", A is "400" and B is "200"; ×, *, x and X all count as the separator.
        /// </summary>
        private static readonly Regex _rgxRectangularCrossSectionSize2 = new Regex(@"(?<A>\d+(\.\d+)?)[×\*xX](?<B>\d+(\.\d+)?)");
        public static Regex RgxRectangularCrossSectionSize2 {
            get { return _rgxRectangularCrossSectionSize2; }
        }

        /// <summary>
        /// For "Duct 500x320 δ=0.75": A is "Duct", B "500", C "320", D "0.75".
        /// </summary>
        private static readonly Regex _rgxRectangularAirDuctName = new Regex(@"^(?<A>[^\d\s]+)\s*(?<B>\d+(\.\d+)?)[×\*xX](?<C>\d+(\.\d+)?)[^\dδ]*[δΔ]=?(?<D>\d+(\.\d+)?)");
        public static Regex RgxRectangularAirDuctName {
            get { return _rgxRectangularAirDuctName; }
        }

        /// <summary>
        /// A must end in a character other than d or D, so the diameter prefix is not absorbed:
        /// "Duct D320 δ=0.6" gives A "Duct", B "320", C "0.6". B takes whole numbers only.
        /// </summary>
        private static readonly Regex _rgxCircularAirDuctName = new Regex(@"(?<A>^[^\d\s]*[^dD\s])\s*[dDφΦ]=?(?<B>\d+)[^\dδ]*δ=?(?<C>\d+(\.\d+)?)");
        public static Regex RgxCircularAirDuctName {
            get { return _rgxCircularAirDuctName; }
        }

        /// <summary>
        /// For "Pipe φ10/6": A is "Pipe", B "10", C "6"; a backslash also separates.
        /// </summary>
        private static readonly Regex _rgxAirConditionPipe = new Regex(@"^(?<A>[^\sφΦ]+)\s*[φΦ](?<B>\d+(\.\d+)?)[\\/](?<C>\d+(\.\d+)?)");
        public static Regex RgxAirConditionPipe {
            get { return _rgxAirConditionPipe; }
        }

        /// <summary>
        /// A is lazy and ends in a character other than d or D, so "Steel pipe DN50" gives A "Steel
        /// pipe", B "DN" and C "50".
        /// </summary>
        private static readonly Regex _rgxPipeName = new Regex(@"^(?<A>\S.*?[^\sdD])\s*(?<B>(([dD][eEnN]?)|[φΦ])=?)(?<C>\d+(\.\d+)?)");
        public static Regex RgxPipeName {
            get { return _rgxPipeName; }
        }

        /// <summary>
        /// The whole string must be two or three ideographs followed by a parenthesised four-digit
        /// number starting with 20.
        /// </summary>
        private static readonly Regex _rgxBillQuota = new Regex(@"^(?<A>[\u4e00-\u9fa5]{2,3})\((?<B>20\d{2})\)$");
        public static Regex RgxBillQuota {
            get { return _rgxBillQuota; }
        }

        /// <summary>
        /// Like RgxBillQuota, but A may be empty, so "(2021)" alone matches.
        /// </summary>
        private static readonly Regex _rgxBillQuota1 = new Regex(@"^(?<A>[\u4e00-\u9fa5]{0,})\((?<B>20\d{2})\)$");
        public static Regex RgxBillQuota1 {
            get { return _rgxBillQuota1; }
        }

        private static readonly Regex _rgxCableModel1 = new Regex(@"\d+(\.\d+)?[^\.\*Xx\+\d]\d+(\.\d+)?");
        public static Regex RgxCableModel1 {
            get { return _rgxCableModel1; }
        }

        /// <summary>
        /// For "ABC-3×(4×2.5)": A "ABC", B "3", C "4", D "2.5"; full-width parentheses are
        /// accepted.
        /// </summary>
        private static readonly Regex _rgxCableModel2 = new Regex(@"(?<A>\S+[^\d-])-?(?<B>\d+)[\*Xx×][\(（](?<C>\d+)[\*Xx×](?<D>\d+(\.\d+)?)[\)）]");
        public static Regex RgxCableModel2 {
            get { return _rgxCableModel2; }
        }

        /// <summary>
        /// For "YJV 4-2.5": A "YJV", B "4", C "2.5"; a third whole number after another separator
        /// fills D.
        /// </summary>
        private static readonly Regex _rgxCableModel3 = new Regex(@"^\s*(?<A>\w.*[^\d\W])\W*(?<B>\d+(\.\d+)?)[^A-Za-z0-9\.\*Xx]+(?<C>\d+(\.\d+)?)([^A-Za-z0-9\.\*Xx]+(?<D>\d+))?$");
        public static Regex RgxCableModel3{
            get { return _rgxCableModel3; }
        }

        /// <summary>
        /// B is a number with up to three decimals or a parenthesised sum such as "(100+200)"; C
        /// follows the ×.
        /// </summary>
        private static readonly Regex _rgxCableTray = new Regex(@"^(?<A>\w.*[^\d\W])[—\s-_]*(?<B>((\d+(\.\d{1,3})?)|(\(\d+(\.\d{1,3})?(\+\d+(\.\d{1,3})?)+\))))[\*xX×](?<C>\d+(\.\d{1,3})?)\D*$");
        public static Regex RgxCableTray {
            get { return _rgxCableTray; }
        }

        private static readonly Regex _rgxCompositeCoreNum = new Regex(@"(?<A>\d+)[\*Xx×][\(（](?<B>\d+)[\*Xx×](?<C>\d+(\.\d+)?)[\)）]");
        public static Regex RgxCompositeCoreNum {
            get { return _rgxCompositeCoreNum; }
        }

        /// <summary>
        /// For "10&lt;x≤20": A "10", B "x", C "20"; ASCII &lt;, full-width ＜ and ≤ are
        /// interchangeable.
        /// </summary>
        private static readonly Regex _rgxDblValueRange = new Regex(@"^(?<A>\d+(\.\d+)?)[<＜≤](?<B>[^<＜≤]+)[<＜≤](?<C>\d+(\.\d+)?)$");
        public static Regex RgxDblValueRange {
            get { return _rgxDblValueRange; }
        }

        private static readonly Regex _rgxGrooveName = new Regex(@"^\D+(?<A>\d{1,4}(\.\d+)?)");
        public static Regex RgxGrooveName {
            get { return _rgxGrooveName; }
        }

        /// <summary>
        /// For "10-20": A "10", B "20"; any single non-digit separates.
        /// </summary>
        private static readonly Regex _rgxIntNumRange = new Regex(@"^(?<A>\d+)\D(?<B>\d+)$");
        public static Regex RgxIntNumRange {
            get { return _rgxIntNumRange; }
        }

        /// <summary>
        /// Only full-width ＜ then ≤ and whole numbers are accepted.
        /// </summary>
        private static readonly Regex _rgxIntValueRange = new Regex(@"^(?<A>\d+)＜(?<B>[^＜≤]+)≤(?<C>\d+)$");
        public static Regex RgxIntValueRange {
            get { return _rgxIntValueRange; }
        }

        private static readonly Regex _rgxFormulaRemark = new Regex(@"【[^【】]*】");
        public static Regex RgxFormulaRemark {
            get { return _rgxFormulaRemark; }
        }

        /// <summary>
        /// Like RgxDblValueRange, but C may also be "+∞".
        /// </summary>
        private static readonly Regex _rgxValueRange = new Regex(@"^(?<A>\d+(\.\d+)?)[<＜≤](?<B>[^<＜≤]+)[<＜≤](?<C>(\d+(\.\d+)?|\+∞))$");
        public static Regex RgxValueRange {
            get { return _rgxValueRange; }
        }

        /// <summary>
        /// Anchored only at the end, so "cable 3x2.5" gives A "3", B "2.5".
        /// </summary>
        private static readonly Regex _rgxSingleWiringModel1 = new Regex(@"(?<A>\d+)\D(?<B>\d+(\.\d+)?)$");
        public static Regex RgxSingleWiringModel1 {
            get { return _rgxSingleWiringModel1; }
        }

        private static readonly Regex _rgxSingleWiringModel2 = new Regex(@"^\s*(?<A>\w+)\W*(?<B>\d+)\D(?<C>\d+(\.\d+)?)$");
        public static Regex RgxSingleWiringModel2 {
            get { return _rgxSingleWiringModel2; }
        }

        /// <summary>
        /// For "3x2.5+1x1.5" at the end: A "3", B "2.5", C "1", D "1.5".
        /// </summary>
        private static readonly Regex _rgxTwoWiringModel1 = new Regex(@"(?<A>\d+)\D(?<B>\d+(\.\d+)?)\+(?<C>\d+)\D(?<D>\d+(\.\d+)?)$");
        public static Regex RgxTwoWiringModel1 {
            get { return _rgxTwoWiringModel1; }
        }

        private static readonly Regex _rgxTwoWiringModel2 = new Regex(@"^\s*(?<A>\w+)\W*(?<B>\d+)\D(?<C>\d+(\.\d+)?)\+(?<D>\d+)\D(?<E>\d+(\.\d+)?)$");
        public static Regex RgxTwoWiringModel2 {
            get { return _rgxTwoWiringModel2; }
        }

        /// <summary>
        /// A is letters or ideographs plus at most one further non-digit; an uppercase DN or DE
        /// before B is skipped.
        /// </summary>
        private static readonly Regex _rgxWiringPipe = new Regex(@"^(?<A>[a-zA-Z\u4e00-\u9fa5]+\D?)[—\s-_]*(DN|DE)?(?<B>\d+(\.\d+)?)");
        public static Regex RgxWiringPipe {
            get { return _rgxWiringPipe; }
        }
    }
}
