/*
 * Integration tests against a talreVo server at Host. One checks the version reply and the error
 * code for an unknown JSON method. The other sends wrong credentials and expects a message box and
 * a fallback version. AnsweringMessageBoxes lets that second test finish without a person closing
 * the box.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using AccountingLinkCommon;
using Xunit;

// Under load, Mono now and then crashed when the two test classes ran at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

// Against the talreVo stand-in that the README's test command starts on https://localhost.
public class ServerTests
{
    const string Host = "https://localhost";

    [Fact]
    public void CheckVersionSeesTheVersion11ServerAndAJsonCallReadsItsError()
    {
        var common = new Common();
        var version = (NameValueCollection)common.checkVersion(Host, "demo", "demo123");
        Assert.Equal("", version["Errors"]);
        Assert.Equal("11", version["gen"]);
        Assert.Equal("Australia", version["Country"]);
        string reply = (string)common.getsimPROResponse(Host, true, "demo", "demo123", "", null, "NoSuchMethod", null, true);
        Assert.Contains("(talreVo Error Code: 2)", ((NameValueCollection)common.parseError(reply))["Error"]);
    }

    [Fact]
    public void WrongCredentialsAreReportedAndTheVersionFallsBack()
    {
        var shown = new List<string>();
        var version = (NameValueCollection)AnsweringMessageBoxes(() => new Common().checkVersion(Host, "demo", "wrong"), shown);
        Assert.Contains(shown, text => text.Contains("talreVo Authentication Details are Invalid"));
        Assert.StartsWith("Unable to Determine talreVo Verion", version["Errors"]);
        // With the version unknown, the reply still carries this fixed version text.
        Assert.Equal("Current talreVo Version: 10.10.3", version["VersionText"]);
    }

    // Runs call on a UI thread, recording and closing the message boxes it shows.
    static object AnsweringMessageBoxes(Func<object> call, List<string> shown)
    {
        object result = null;
        var ui = new Thread(() =>
        {
            // A Windows Forms timer ticks only while its thread pumps messages, and the modal loop
            // of an open message box does that pumping, so the timer can close the box while call
            // is still blocked.
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (var box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                {
                    // The text is gathered by joining every non-public instance string field of
                    // the form, so the test can match it without knowing which field holds it.
                    shown.Add(string.Join(" ", box.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(f => f.FieldType == typeof(string)).Select(f => (string)f.GetValue(box))));
                    box.Close();
                }
            };
            timer.Start();
            result = call();
            timer.Stop();
        });
        // Windows Forms needs a single-threaded apartment on the thread that shows message boxes.
        ui.SetApartmentState(ApartmentState.STA);
        ui.Start();
        // The test fails rather than hangs if call has not returned within two minutes.
        Assert.True(ui.Join(TimeSpan.FromMinutes(2)));
        return result;
    }
}
