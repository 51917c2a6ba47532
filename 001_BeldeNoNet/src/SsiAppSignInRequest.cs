/*
 * Holds the fields of a sign-in request and turns them into a query-string URL for the sign-in
 * address. The constructors fill in the username, a digest of the password and optional
 * picture-check values. ToString assembles these in a fixed order, and adds the pid, pic and
 * algorithm parameters only when Pid is set.
 */
using System.Text;
using System.Web;

namespace BeldeNo.Net
{
    /// <summary>
    /// <block>SsiAppSignInRequest</block>由客户端向服务器发送登陆请求。
    /// </summary>
    public class SsiAppSignInRequest
    {
        #region "Fields"
        private string m_SignInUri;
        private string m_Username;
        private string m_Digest;
        private string m_Pid;
        private string m_Algorithm;
        private string m_PicRsp;
        #endregion

        public SsiAppSignInRequest()
        {}

        public SsiAppSignInRequest(string SignInUri, string Username, string Password)
        {
            this.SignInUri = SignInUri;
            this.Username = Username;
            // Only the digest from SecurityHelper.EncryptV4 is kept; the plain password is not
            // stored in any field.
            this.Digest = SecurityHelper.EncryptV4(Password);
        }

        public SsiAppSignInRequest(string SignInUri, string Username, string Password, string Pid, string PicRsp, string Algorithm)
            : this(SignInUri, Username, Password)
        {
            // The chained constructor runs first, so the URI, username and digest are already set
            // when these optional values are assigned.
            this.Pid = Pid;
            this.PicRsp = PicRsp;
            this.Algorithm = Algorithm;
        }

        #region "Properties"
        public string SignInUri
        {
            set { m_SignInUri = value; }
            get { return m_SignInUri; }
        }

        public string Username
        {
            set { m_Username = value; }
            get { return m_Username; }
        }

        public string Digest
        {
            set { m_Digest = value; }
            get { return m_Digest; }
        }

        public string Pid
        {
            set { m_Pid = value; }
            get { return m_Pid; }
        }

        public string Algorithm
        {
            set { m_Algorithm = value; }
            get { return m_Algorithm; }
        }

        public string PicRsp
        {
            set { m_PicRsp = value; }
            get { return m_PicRsp; }
        }
        #endregion

        /// <summary>
        /// Declared with new, so it hides rather than overrides Object.ToString; a call through an
        /// object-typed reference returns the default type name, not this URL.
        /// </summary>
        public new string ToString()
        {
            StringBuilder SB = new StringBuilder();
            SB.Append(string.Format("{0}?mobileno={1}", SignInUri, HttpUtility.UrlEncode(Username)));
            SB.Append("&domains=fetion.com.cn");
            // Each extra domain is URL-encoded together with its leading semicolon, so the
            // semicolons become %3b while the first domain stays raw.
            SB.Append(HttpUtility.UrlEncode(";m161.com.cn"));
            SB.Append(HttpUtility.UrlEncode(";www.ikuwa.cn"));
            SB.Append(HttpUtility.UrlEncode(";games.fetion.com.cn"));
            SB.Append(HttpUtility.UrlEncode(";turn.fetion.com.cn"));
            SB.Append(HttpUtility.UrlEncode(";pos.fetion.com.cn"));
            // The pid, pic and algorithm values are appended unencoded, and only when Pid is
            // non-empty; an empty PicRsp or Algorithm still yields pic= or algorithm= with nothing
            // after it.
            if (!string.IsNullOrEmpty(Pid))
            {
                SB.Append(string.Format("&pid={0}", Pid));
                SB.Append(string.Format("&pic={0}", PicRsp));
                SB.Append(string.Format("&algorithm={0}", Algorithm));
            }
            SB.Append("&v4digest-type=1");
            SB.Append(string.Format("&v4digest={0}", Digest));
            return SB.ToString();
        }
    }
}
