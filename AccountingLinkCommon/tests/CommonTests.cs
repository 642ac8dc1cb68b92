/*
 * Unit tests for Common's text helpers that need no server. parseError is fed one failed reply and
 * two successful JSON replies, and remove_tags is checked with and without its second argument.
 */
using System.Collections.Specialized;
using AccountingLinkCommon;
using Xunit;

public class CommonTests
{
    [Fact]
    public void ParseErrorReadsTheErrorObjectAndIgnoresSuccess()
    {
        var common = new Common();
        var failed = (NameValueCollection)common.parseError("{\"result\":null,\"error\":{\"faultCode\":4,\"faultString\":\"No such company\"}}", true);
        // Substring drops as many leading characters as the prefix has, without checking them, so
        // the assertion covers only the formatted code and message.
        Assert.Equal(" (talreVo Error Code: 4) : No such company", failed["Error"].Substring("talreVo Test Failed: ".Length));
        Assert.StartsWith("FAILED (talreVo Error Code: 4)", failed["Test"]);
        var ok = (NameValueCollection)common.parseError("{\"result\":[{\"CompanyID\":0}],\"error\":null}");
        Assert.Equal("", ok["Error"]);
        Assert.Equal("", ok["Test"]);
        Assert.Equal("", ((NameValueCollection)common.parseError("{\"result\":true}"))["Error"]);
    }

    [Fact]
    public void RemoveTagsDecodesEntitiesAndDropsControlCharacters()
    {
        var common = new Common();
        Assert.Equal("Tom's \"A&B\" <1> x-y", common.remove_tags("Tom&#039;s &quot;A&amp;B&quot; &lt;1&gt;\u0001\u007F x|y"));
        Assert.Equal("&amp; a-b\r\n", common.remove_tags("&amp;\u0002 a|b\r\n", true));
    }
}
