/*
 * Wraps the server's reply to a sign-in request and pulls the verification algorithm and type out
 * of its W header with regular expressions, returning null for either one that is absent.
 */
using System.Text.RegularExpressions;

namespace BeldeNo.Net
{
    /// <summary>
    /// <block>SignInSipcStep2Response</block>服务器对登陆请求的响应。
    /// </summary>
    public class SignInSipcStep2Response : SipResponse
    {
        public SignInSipcStep2Response()
        { }

        public SignInSipcStep2Response(string Response) : base(Response)
        { }

        #region Properties.
        public string VerifyAlgorithm
        { get {
            // Given W text such as Verify algorithm="abc",type="pic" this yields abc; the \w+
            // group stops at the first non-word character.
            Match oMatch = Regex.Match(this["W"], "Verify algorithm=\"(?<VERIFY>\\w+)\"");
            if (oMatch.Success)
                return oMatch.Groups["VERIFY"].Value;
            return null;
        } }

        public string VerifyType
        {
            get
            {
                Match oMatch = Regex.Match(this["W"], "type=\"(?<TYPE>\\w+)\"");
                if (oMatch.Success)
                    return oMatch.Groups["TYPE"].Value;
                return null;
            }
        }
        #endregion
    }
}
