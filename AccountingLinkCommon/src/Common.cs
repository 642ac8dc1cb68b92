/*
 * Sends requests to a remote service by HTTP POST and turns its replies into name/value results. A
 * request is either a JSON call to the /api/ endpoint or an XML document to /staff/interface/.
 * checkVersion drives the rest: it asks getsimPROResponse for the version over the JSON path and
 * uses parseError to pull any fault out of the reply. If the JSON reply is empty it sends an XML
 * request instead, and if the lookup fails it reports a default version. getsimPROResponse returns
 * error text rather than throwing, and runs XML-path replies through remove_tags to strip control
 * and high characters. VersionResult, ExtraList and ErrorResult are the plain data shapes passed
 * between these steps.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Linq;
using Microsoft.VisualBasic;
using Interaction = Microsoft.VisualBasic.Interaction;
using Conversion = Microsoft.VisualBasic.Conversion;
using Strings = Microsoft.VisualBasic.Strings;
using VBMath = Microsoft.VisualBasic.VBMath;
using Microsoft.VisualBasic.CompilerServices;

namespace AccountingLinkCommon
{
    /// <summary>
    /// Holds the request, error-parsing and text-cleaning helpers. Every public method returns
    /// object, and callers cast or convert the result themselves.
    /// </summary>
    public class Common
    {
        private JsonSerializer serialiser;
        private string thisJson;

        public Common()
        {
            serialiser = new JsonSerializer();
        }

        /// <summary>
        /// Returns a NameValueCollection with the keys gen, major, minor, bugfix, stage_type,
        /// stage_number, Errors, Message, VersionText and Country. It returns normally even when
        /// the lookup fails, because failures are written into Errors and the version fields
        /// instead of being thrown.
        /// </summary>
        public object checkVersion(string webaddress, string Username, string Password)
        {
            object checkVersionRet = default;

            string thisMessage;
            // Every key is added up front so callers can index any of them after a partial
            // failure. Version parts start as "0" and text fields start empty.
            NameValueCollection c = new NameValueCollection();
            string PostData;
            var V11 = false;

            c.Add("gen", Conversions.ToString(0));
            c.Add("major", Conversions.ToString(0));
            c.Add("minor", Conversions.ToString(0));
            c.Add("bugfix", Conversions.ToString(0));
            c.Add("stage_type", Conversions.ToString(0));
            c.Add("stage_number", Conversions.ToString(0));
            c.Add("Errors", "");
            c.Add("Message", "");
            c.Add("VersionText", "");
            c.Add("Country", "");
            PostData = webaddress;
            thisMessage = "NA";
            try
            {
                string methodName;
                methodName = "VersionRetrieve";
                VersionResult ret = new VersionResult();
                V11 = true;
                // Passes V11 = true with no optionals, so the body is
                // {"method":"VersionRetrieve","params":{}}. Because isProxy is false, the proxy
                // strings built from booleans ("False", "True") are never read.
                var result = Conversions.ToString(this.getsimPROResponse(webaddress, V11, Username, Password, "", null, methodName, null, false, false, Conversions.ToString(false), Conversions.ToString(false), Conversions.ToString(true), Conversions.ToString(false)));
                // getsimPROResponse returns "" only when the server sends an empty body. Its own
                // failure text is not JSON, so JObject.Parse throws and control jumps to the outer
                // catch and its default version.
                if (Operators.CompareString(result, "", false) != 0)
                {
                        JObject json = JObject.Parse(result);
                        // When the reply has no "result" property, child is null and ToString
                        // throws, which also ends in the outer catch.
                        JToken child = json["result"];
                        var settings = new JsonSerializerSettings();
                        settings.NullValueHandling = NullValueHandling.Ignore;
                        ret = JsonConvert.DeserializeObject<VersionResult>(child.ToString(), settings);
                        NameValueCollection error = new NameValueCollection();
                        // parseError runs on the same raw reply after the result has been read.
                        // Any non-empty Error is copied into Errors and rethrown, and the outer
                        // catch then replaces Errors with its fallback text, which includes this
                        // message.
                        error = (NameValueCollection)this.parseError(result);
                        if (Operators.CompareString(error["Error"], "", false) != 0)
                        {
                            c["Errors"] = error["Error"];
                            throw new ApplicationException(error["Error"]);
                        }
                }
                else
                {
                    // Builds the XML request
                    // <Details><Login><User/><Pass/></Login><RequestVersion><Search/></RequestVersion></Details>
                    // in memory. getsimPROResponse reads this stream when V11 is false.
                    MemoryStream data = new MemoryStream();
                    XmlWriter writer = XmlWriter.Create(data);
                    writer.WriteStartElement("Details");
                    writer.WriteStartElement("Login");
                    writer.WriteElementString("User", Username);
                    writer.WriteElementString("Pass", Password);
                    writer.WriteEndElement();    // Login
                    writer.WriteStartElement("RequestVersion");
                    writer.WriteElementString("Search", "");
                    writer.WriteEndElement();    // Request Version
                    writer.WriteEndElement();    // Details
                    writer.Close();
                    result = Conversions.ToString(this.getsimPROResponse(webaddress, false, Username, Password, "", data, "", null, false, false, "", "", "", ""));
                    // Drops anything before the first '<' so LoadXml sees the document start. A
                    // reply with no '<' gives IndexOf -1, Substring throws, and control reaches
                    // the outer catch.
                    result = result.Substring(result.IndexOf("<"));
                    var doc = new XmlDocument();
                    doc.LoadXml(result);
                    var nodes = doc.GetElementsByTagName("Versions");
                    var fNode = nodes.Item(0);
                    // The XPath "//Version" is absolute, so it searches the whole document rather
                    // than only under fNode, and only the first match is used.
                    var childNodes = fNode.SelectNodes("//Version");
                    var child = childNodes[0];
                    var seri = new XmlSerializer(ret.GetType());
                    string theString;
                    // XmlSerializer for VersionResult expects a root element of that name, so the
                    // Version tags are renamed. Only the exact tags without attributes are
                    // replaced.
                    theString = child.OuterXml.Replace("<Version>", "<VersionResult>").Replace("</Version>", "</VersionResult>");
                    ret = (VersionResult)seri.Deserialize(new StringReader(theString));
                }

                // CompareString treats null as empty, so a missing VersionNumber also falls back
                // to 10.10.3.
                if (Operators.CompareString(ret.VersionNumber, "", false) == 0)
                {
                    c["Message"] = "Defaulting to 10.10.3\r\n";
                    ret.VersionNumber = "10.10.3";
                    ret.Country = "";
                }

                try
                {
                    c["Country"] = ret.Country;
                }
                catch (Exception ex)
                {
                }

                // A version such as "10.10.3" splits into three parts.
                string[] verchart = Strings.Split(ret.VersionNumber, ".", -1, CompareMethod.Binary);
                try
                {
                    // Parts are assigned in order until the array runs out. For "10.10.3", gen,
                    // major and minor get 10, 10 and 3, and then verchart[3] throws and is
                    // swallowed, so bugfix and both stage fields keep "0".
                    c["gen"] = verchart[0];
                    c["major"] = verchart[1];
                    c["minor"] = verchart[2];
                    c["bugfix"] = verchart[3];
                    c["stage_type"] = verchart[4];
                    c["stage_number"] = verchart[5];
                }
                catch (Exception ex)
                {
                }

                // Push out response
                try
                {
                    // Only gen and major appear here, so "10.10.3" yields "Current talreVo
                    // Version: 10.10".
                    c["VersionText"] = "Current talreVo Version: " + c["gen"] + "." + c["major"];
                }
                catch (Exception ex)
                {
                }
            }
            catch (Exception ex)
            {
                // Sets gen, major and minor only. bugfix and the stage fields keep whatever they
                // held, which is "0" unless they were assigned earlier.
                var error = ex;
                c["Errors"] = "Unable to Determine talreVo Verion (please contact support as this may prevent the link from working correctly).  Assuming verion 10.10.3: " + error.Message;
                c["gen"] = "10";
                c["major"] = "10";
                c["minor"] = "3";
                c["VersionText"] = "Current talreVo Version: 10.10.3";
            }

            checkVersionRet = c;
            return checkVersionRet;
        }

        /// <summary>
        /// Posts one request and returns the reply body as a string, or a message string when
        /// anything throws. When V11 is true the body is JSON built from procedure and optionals,
        /// and rhonda is ignored. When V11 is false the body is the text of rhonda, which must then
        /// be non-null or the call returns error text.
        /// </summary>
        public object getsimPROResponse(string webaddress, bool V11, string Username, string Password, string company_ID, MemoryStream rhonda, string procedure = "", IList<ExtraList> optionals = null, bool isTest = false, bool isProxy = false, string proxyHost = "", string proxyPort = "", string proxyUsername = "", string proxyPassword = "")
        {
            object getsimPROResponseRet = default;

            getsimPROResponseRet = "";
            try
            {
                string requestAddress = webaddress;
                requestAddress += V11 ? "/api/" : "/staff/interface/";
                string PostData = "";
                if (V11)
                {
                    requestAddress += "?input=json";
                    var jsonBuilder = new StringBuilder();
                    var stringWriter = new StringWriter(jsonBuilder);
                    var jsonWriter = (JsonWriter)new JsonTextWriter(stringWriter);
                    jsonWriter.Formatting = Newtonsoft.Json.Formatting.Indented;

                    jsonWriter.WriteStartObject();
                    {
                        jsonWriter.WritePropertyName("method");
                        jsonWriter.WriteValue(procedure);

                        jsonWriter.WritePropertyName("params");
                        jsonWriter.WriteStartObject();
                        if (optionals is object)
                        {
                            foreach (var optional in optionals)
                            {
                                // A CompanyID entry always takes its value from the company_ID
                                // argument, converted to an integer, and ignores optional.value.
                                if (Operators.CompareString(optional.key, "CompanyID", false) == 0)
                                {
                                    jsonWriter.WritePropertyName("CompanyID");
                                    jsonWriter.WriteValue(Conversions.ToInteger(company_ID));
                                }
                                else
                                {
                                    // The type names are matched case-sensitively. An entry whose
                                    // type is none of Integer, String, Double, Boolean or Array
                                    // writes neither name nor value.
                                    string theType = (string)optional.type;
                                    if (Operators.CompareString(theType, "Integer", false) == 0)
                                    {
                                        jsonWriter.WritePropertyName(optional.key);
                                        jsonWriter.WriteValue(Conversions.ToInteger(optional.value));
                                    }
                                    else if (Operators.CompareString(theType, "String", false) == 0)
                                    {
                                        jsonWriter.WritePropertyName(optional.key);
                                        jsonWriter.WriteValue(Conversions.ToString(optional.value));
                                    }
                                    else if (Operators.CompareString(theType, "Double", false) == 0)
                                    {
                                        jsonWriter.WritePropertyName(optional.key);
                                        jsonWriter.WriteValue(Conversions.ToDouble(optional.value));
                                    }
                                    else if (Operators.CompareString(theType, "Boolean", false) == 0)
                                    {
                                        jsonWriter.WritePropertyName(optional.key);
                                        jsonWriter.WriteValue(Conversions.ToBoolean(optional.value));
                                    }
                                    else if (Operators.CompareString(theType, "Array", false) == 0)
                                    {
                                        jsonWriter.WritePropertyName(optional.key);
                                        // Array values are split on commas and written as strings,
                                        // so "1,2,3" becomes ["1","2","3"] and not numbers.
                                        string[] array = optional.value.ToString().Split(',');
                                        jsonWriter.WriteStartArray();
                                        foreach (string item in array)
                                        {
                                            jsonWriter.WriteValue(item);
                                        }
                                        jsonWriter.WriteEndArray();
                                    }
                                }
                            }
                        }
                        jsonWriter.WriteEndObject();
                    }
                    jsonWriter.WriteEndObject();
                    string json = stringWriter.GetStringBuilder().ToString();
                    stringWriter.Close();
                    jsonWriter.Flush();
                    PostData = json;
                }

                else
                {
                    string cletus = "";
                    // rhonda is read from its start regardless of its current position, and ASCII
                    // decoding turns bytes above 127 into '?'.
                    cletus = Encoding.ASCII.GetString(rhonda.ToArray());
                    cletus = cletus.Replace("ï¿½", "");
                    PostData = cletus;
                }

                var request = WebRequest.Create(requestAddress);

                // Credentials are attached only on the JSON path. The XML path carries the user
                // name and password inside the posted document.
                if (V11)
                {
                    NetworkCredential myNetworkCredential = new NetworkCredential();
                    myNetworkCredential.UserName = Username;
                    myNetworkCredential.Password = Password;
                    request.Credentials = myNetworkCredential;
                }
                request.Method = "POST";
                // Both paths send the text/xml content type, even for a JSON body.
                request.ContentType = "text/xml";

                byte[] byteArray;
                // The byte encoding must match the one used to read the reply below: UTF-8 for
                // JSON, and ASCII for XML, where non-ASCII characters become '?'.
                if (V11)
                    byteArray = Encoding.UTF8.GetBytes(PostData);
                else
                {
                    byteArray = Encoding.ASCII.GetBytes(PostData);
                }

                // WebRequest.Timeout is in milliseconds, so this allows 110 seconds for the
                // response.
                request.Timeout = 110000;
                if (isProxy)
                {
                    WebProxy myProxy;
                    // When no port is given, the proxy is built from the host string with bypass
                    // for local addresses turned on.
                    if (Operators.CompareString(proxyPort, "", false) != 0)
                        myProxy = new WebProxy(proxyHost, Conversions.ToInteger(proxyPort));
                    else
                    {
                        myProxy = new WebProxy(proxyHost, true);
                    }
                    // Proxy credentials are set only when both the user name and the password are
                    // non-empty.
                    if (Operators.CompareString(proxyUsername, "", false) != 0 & Operators.CompareString(proxyPassword, "", false) != 0)
                        myProxy.Credentials = new NetworkCredential(proxyUsername, proxyPassword);
                    request.Proxy = myProxy;
                }

                // ContentLength must be set before GetRequestStream and must equal the bytes
                // written, or the request fails.
                request.ContentLength = byteArray.Length;

                var dataStream = request.GetRequestStream();

                // Write the data to the request stream.
                dataStream.Write(byteArray, 0, byteArray.Length);

                // Close the Stream object.
                dataStream.Close();

                var response = request.GetResponse();

                string responseFromServer = "";
                if (V11)
                {
                    var sr = new StreamReader(response.GetResponseStream(), Encoding.UTF8);
                    responseFromServer = sr.ReadToEnd();
                }
                else
                {
                    var sr = new StreamReader(response.GetResponseStream(), Encoding.ASCII);
                    responseFromServer = sr.ReadToEnd();
                    // specialonly = true skips entity decoding, so only control and high
                    // characters are stripped and '|' is replaced.
                    responseFromServer = Conversions.ToString(this.remove_tags(responseFromServer, true));
                }

                getsimPROResponseRet = responseFromServer;

            }
            catch (Exception ex)
            {
                var e = ex;
                // A 401 is recognised by searching the exception message text. It shows a message
                // box unless isTest is set, and in both cases it returns the same text rather than
                // throwing.
                if (e.Message.IndexOf("(401) Unauthorized") >= 0)
                {
                    if (!isTest)
                        Interaction.MsgBox("talreVo Authentication Details are Invalid.  Please check your username and password.");
                    getsimPROResponseRet = "talreVo Authentication Details are Invalid.  Please check your username and password.";
                }
                else
                {
                    // Callers must tell this failure text apart from a real reply by its content.
                    // checkVersion relies on it not being valid JSON.
                    getsimPROResponseRet = "Error getting response from talreVo (" + webaddress + "): " + e.Message;
                }
            }
            return getsimPROResponseRet;
        }

        /// <summary>
        /// Returns a NameValueCollection with Test and Error, both "" unless the reply carries an
        /// "error" object.
        /// </summary>
        public object parseError(string response, bool isTest = false)
        {
            object parseErrorRet = default;

            NameValueCollection ret = new NameValueCollection();
            ret.Add("Test", "");
            ret.Add("Error", "");

            // response must be JSON. There is no catch here, so invalid input throws to the
            // caller.
            JObject results = JObject.Parse(response);
            IList<ErrorResult> errors;
            errors = new List<ErrorResult>();
            ErrorResult pp;
            {
                var settings = new JsonSerializerSettings();
                settings.NullValueHandling = NullValueHandling.Ignore;
                // A missing "error" property becomes "", and deserialising "" yields null, which
                // leaves both entries empty.
                pp = JsonConvert.DeserializeObject<ErrorResult>(results["error"]?.ToString() ?? "", settings);
            }

            // ErrorResult's constructor sets faultString to "", and null JSON values are ignored.
            // Any present "error" object therefore produces a non-empty Error, even when it has no
            // faultString.
            if (pp is object)
            {
                errors.Add(pp);

                // Check if error exists
                if (errors.Count > 0)
                {
                    foreach (var e in errors)
                    {
                        if (e is object)
                        {
                            if (e.faultString is object)
                            {
                                string theType = "";
                                if (isTest)
                                {
                                    // For faultCode 5 and faultString "Bad", Test becomes "FAILED
                                    // (talreVo Error Code: 5) : Bad" and Error gets the "talreVo
                                    // Test Failed: " prefix.
                                    ret["Test"] = "FAILED (talreVo Error Code: " + Conversions.ToString(e.faultCode) + ") : " + e.faultString;
                                    theType = "talreVo Test Failed: ";
                                }
                                // Outside test mode theType is "", so Error starts with a space,
                                // for example " (talreVo Error Code: 5) : Bad".
                                ret["Error"] = theType + " (talreVo Error Code: " + Conversions.ToString(e.faultCode) + ") : " + e.faultString;
                            }
                        }
                    }
                }
            }

            parseErrorRet = ret;
            return parseErrorRet;
        }

        /// <summary>
        /// Returns the cleaned string. A null line comes back as null, and any exception leaves the
        /// text as far as it had been changed.
        /// </summary>
        public object remove_tags(string line, bool specialonly = false)
        {
            object remove_tagsRet = default;
            int i;
            try
            {
                if (line is object)
                {
                    if (!specialonly)
                    {
                        // Because &amp; is decoded before &lt; and &gt;, text such as "&amp;lt;"
                        // ends up as "<".
                        line = line.Replace("&#039;", "'");
                        line = line.Replace("&quot;", "\"");
                        line = line.Replace("&amp;", "&");
                        line = line.Replace("&lt;", "<");
                        line = line.Replace("&gt;", ">");
                        line = line.Replace("&#96;", "`");
                        line = line.Replace("&#35;", "#");
                        line = line.Replace("&#37;", "%");
                        line = line.Replace("&#94;", "^");
                        line = line.Replace("&#33;", "!");
                        line = line.Replace("&#45;", "-");
                        line = line.Replace("&#44;", ",");
                        line = line.Replace("&#47;", "/");
                        line = line.Replace("&#61;", "=");
                        line = line.Replace("&#64;", "@");
                        line = line.Replace("&#63;", "?");
                        line = line.Replace("<br />", " ");
                    }

                    // The control-character passes skip codes 10 and 13, so line feeds and
                    // carriage returns survive. Tab (9) and code 127 are removed along with the
                    // rest.
                    i = 0;
                    do
                    {
                        line = line.Replace(Conversions.ToString(Strings.Chr(i)), "");
                        i = checked(i + 1);
                    }
                    while (i <= 9);

                    i = 11;
                    do
                    {
                        line = line.Replace(Conversions.ToString(Strings.Chr(i)), "");
                        i = checked(i + 1);
                    }
                    while (i <= 12);

                    i = 14;
                    do
                    {
                        line = line.Replace(Conversions.ToString(Strings.Chr(i)), "");
                        i = checked(i + 1);
                    }
                    while (i <= 31);
                    line = line.Replace("\u007F", "");

                    // Strings.Chr maps codes 128 to 255 through the system ANSI code page, so
                    // which characters are removed depends on that code page.
                    i = 128;
                    do
                    {
                        line = line.Replace(Conversions.ToString(Strings.Chr(i)), "");
                        i = checked(i + 1);
                    }
                    while (i <= 255);
                    // Pipes are turned into hyphens after cleaning, so no '|' survives in the
                    // result.
                    line = line.Replace("|", "-");
                }
            }
            catch (Exception ex)
            {
            }
            remove_tagsRet = line;
            return remove_tagsRet;
        }

        /// <summary>
        /// Returns the application base directory as a string.
        /// </summary>
        public object get_path()
        {
            object get_pathRet = default;
            string p = default;
            p = AppDomain.CurrentDomain.BaseDirectory;
            // Drops the last character, which removes the trailing separator when BaseDirectory
            // ends with one.
            get_pathRet = p.Substring(0, checked(p.Length - 1));
            return get_pathRet;
        }
    }

    /// <summary>
    /// Filled either from the JSON "result" object or from the renamed &lt;VersionResult&gt; XML
    /// element. Both sources must use the names VersionNumber and Country.
    /// </summary>
    public class VersionResult
    {
        private string _VersionNumber;
        public string VersionNumber
        {
            get
            {
                return _VersionNumber;
            }

            set
            {
                _VersionNumber = value;
            }
        }

        private string _Country;
        public string Country
        {
            get
            {
                return _Country;
            }

            set
            {
                _Country = value;
            }
        }
    }

    /// <summary>
    /// One named parameter for the JSON "params" object. key becomes the property name, and type
    /// chooses how value is converted.
    /// </summary>
    public class ExtraList
    {
        private string _key;
        private object _value;
        private string _type;
        /// <summary>
        /// Starting every field at "" means an entry whose type is never set is skipped by
        /// getsimPROResponse rather than causing a null comparison.
        /// </summary>
        public ExtraList()
        {
            key = "";
            value = "";
            type = "";
        }

        public string key
        {
            get
            {
                return _key;
            }

            set
            {
                _key = value;
            }
        }

        public object value
        {
            get
            {
                return _value;
            }

            set
            {
                _value = value;
            }
        }

        public string type
        {
            get
            {
                return _type;
            }

            set
            {
                _type = value;
            }
        }
    }

    /// <summary>
    /// Shape of the JSON "error" object read by parseError. Only faultCode and faultString feed its
    /// result.
    /// </summary>
    public class ErrorResult
    {
        private int _faultCode;
        /// <summary>
        /// XmlSerializer skips these two properties. parseError fills them from JSON instead.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public int faultCode
        {
            get
            {
                return _faultCode;
            }

            set
            {
                _faultCode = value;
            }
        }

        private string _faultString;
        [System.Xml.Serialization.XmlIgnore()]
        public string faultString
        {
            get
            {
                return _faultString;
            }

            set
            {
                _faultString = value;
            }
        }

        private string _ErrorType;
        public string ErrorType
        {
            get
            {
                return _ErrorType;
            }

            set
            {
                _ErrorType = value;
            }
        }

        private string _Message;
        public string Message
        {
            get
            {
                return _Message;
            }

            set
            {
                _Message = value;
            }
        }

        private string _json;
        public string json
        {
            get
            {
                return _json;
            }

            set
            {
                _json = value;
            }
        }

        /// <summary>
        /// These defaults stay in place for any property the JSON omits or sets to null, because
        /// parseError ignores null values.
        /// </summary>
        public ErrorResult()
        {
            faultCode = 0;
            faultString = "";
            ErrorType = "";
            Message = "";
            json = "";
        }
    }
}
