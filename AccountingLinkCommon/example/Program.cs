// Example: ask a talreVo server for its version, then show how a failed JSON call reads.
// Usage: mono AccountingLinkCommon.Example.exe [https://host] [user] [password]
using System;
using System.Collections.Specialized;
using AccountingLinkCommon;

public static class Program
{
    public static void Main(string[] args)
    {
        string host = args.Length > 0 ? args[0] : "https://localhost";
        string user = args.Length > 1 ? args[1] : "demo";
        string password = args.Length > 2 ? args[2] : "demo123";
        var common = new Common();

        var version = (NameValueCollection)common.checkVersion(host, user, password);
        Console.WriteLine(version["VersionText"] + " (" + version["gen"] + "." + version["major"] + "." + version["minor"] + ", country " + version["Country"] + ")");
        if (version["Errors"] != "") Console.WriteLine(version["Errors"]);

        string reply = (string)common.getsimPROResponse(host, true, user, password, "", null, "NoSuchMethod", null, true);
        Console.WriteLine("Reply: " + reply);
        if (reply.StartsWith("{")) Console.WriteLine("parseError: " + ((NameValueCollection)common.parseError(reply))["Error"]);
    }
}
