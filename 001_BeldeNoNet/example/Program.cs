using System;
using BeldeNo.Net;

// With a mobile number and a password (and optionally the sign-in URI) prints the sign-in
// address; with no arguments reads a SIP-C reply from standard input and prints its verify request.
if (args.Length >= 2)
{
    string Uri = args.Length > 2 ? args[2] : "https://sign-in.example/ssiapp";
    Console.WriteLine(new SsiAppSignInRequest(Uri, args[0], args[1]).ToString());
}
else
{
    SignInSipcStep2Response Reply = new SignInSipcStep2Response(Console.In.ReadToEnd());
    Console.WriteLine("VerifyAlgorithm: " + (Reply.VerifyAlgorithm ?? "(none)"));
    Console.WriteLine("VerifyType: " + (Reply.VerifyType ?? "(none)"));
}
