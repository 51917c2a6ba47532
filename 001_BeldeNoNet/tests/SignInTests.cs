/*
 * xUnit tests that compare built sign-in addresses and parsed SIP-C reply fields against exact
 * expected strings, each test building one object from literal input.
 */
using BeldeNo.Net;
using Xunit;

namespace BeldeNo.Net.Tests
{
    public class SignInTests
    {
        /// <summary>
        /// Query tail that every expected address carries right after the mobile number, with
        /// semicolons escaped as %3b.
        /// </summary>
        private const string Domains = "&domains=fetion.com.cn%3bm161.com.cn%3bwww.ikuwa.cn%3bgames.fetion.com.cn%3bturn.fetion.com.cn%3bpos.fetion.com.cn";
        private const string Digest = "8BE3FB25EC2616EC504641BBF839C122F2424B01";

        [Fact]
        public void AddressWithoutCaptcha()
        {
            string Address = new SsiAppSignInRequest("https://uid.example/ssiportal", "13800138000", "abc123").ToString();

            Assert.Equal("https://uid.example/ssiportal?mobileno=13800138000" + Domains + "&v4digest-type=1&v4digest=" + Digest, Address);
        }

        [Fact]
        public void AddressWithCaptchaTrio()
        {
            string Address = new SsiAppSignInRequest("https://uid.example/ssiportal", "+86 138", "abc123", "pid42", "XK7Q", "piccChangeMe").ToString();

            // The mobile number is expected URL-encoded, with '+' as %2b and the space as '+', and
            // the captcha values come ahead of the digest.
            Assert.Equal("https://uid.example/ssiportal?mobileno=%2b86+138" + Domains + "&pid=pid42&pic=XK7Q&algorithm=piccChangeMe&v4digest-type=1&v4digest=" + Digest, Address);
        }

        [Fact]
        public void VerifyRequestFromReplyWithW()
        {
            // The body line also starts with 'W:', and the expected values show that only lines
            // before the empty line count as headers.
            string Reply = "SIP-C/4.0 421 Extension Required\r\nI: 1\r\nQ: 2 R\r\nW: Verify algorithm=\"piccChangeMe\",type=\"GeneralPic\"\r\nL: 0\r\n\r\nW: body is not a header";
            SignInSipcStep2Response Response = new SignInSipcStep2Response(Reply);

            Assert.Equal("piccChangeMe", Response.VerifyAlgorithm);
            Assert.Equal("GeneralPic", Response.VerifyType);
        }

        [Fact]
        public void VerifyRequestIsNullWithoutW()
        {
            // Bare \n line endings must parse too.
            SignInSipcStep2Response Response = new SignInSipcStep2Response("SIP-C/4.0 200 OK\nI: 1\nQ: 2 R\n\n");

            Assert.Null(Response.VerifyAlgorithm);
            Assert.Null(Response.VerifyType);
        }

        [Fact]
        public void SendSmsReplyHeader()
        {
            SendCatSmsResponse Response = new SendCatSmsResponse("SIP-C/4.0 280 Send SMS OK\r\nI: 5\r\nQ: 3 M\r\nD: Tue, 15 Dec 2026 08:00:00 GMT\r\nXI: 0A1B\r\n\r\n");

            Assert.Equal("Tue, 15 Dec 2026 08:00:00 GMT", Response["D"]);
            // An absent header reads as an empty string, not null.
            Assert.Equal("", Response["W"]);
        }
    }
}
