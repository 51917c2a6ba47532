/*
 * SIP reply type, constructed empty or from raw response text.
 */
namespace BeldeNo.Net
{
    public class SendCatSmsResponse : SipResponse
    {
        public SendCatSmsResponse() : base()
        { }

        public SendCatSmsResponse(string Response) : base(Response)
        { }
    }
}
