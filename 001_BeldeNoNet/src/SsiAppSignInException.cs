/*
 * Exception carrying a sign-in failure's status code, tip text and algorithm as plain settable
 * properties, so a caller can read them after catching it.
 */
using System;

namespace BeldeNo.Net
{
    /// <summary>
    /// 来自<see cref="SsiAppSignInResponse"/>发起的登陆异常。
    /// </summary>
    public class SsiAppSignInException : Exception
    {
        #region "Fields"
        private int m_StatusCode;
        private string m_TipText;
        private string m_Algorithm;
        #endregion

        /// <summary>
        /// No message is passed to the base Exception, so Message keeps its default text and the
        /// failure details live only in these fields.
        /// </summary>
        public SsiAppSignInException(int StatusCode, string TipText, string Algorithm)
        {
            this.m_StatusCode = StatusCode;
            this.m_TipText = TipText;
            this.m_Algorithm = Algorithm;
        }

        #region "Properties"
        public int StatusCode
        {
            get { return m_StatusCode; }
            set { m_StatusCode = value; }
        }

        public string TipText
        {
            get { return m_TipText; }
            set { m_TipText = value; }
        }

        public string Algorithm
        {
            get { return m_Algorithm; }
            set { m_Algorithm = value; }
        }
        #endregion
    }
}
