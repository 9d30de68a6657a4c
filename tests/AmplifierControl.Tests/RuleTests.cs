/*
 * Checks Form1's private display rules through reflection: how the nested Query type's Update
 * writes a reply according to the control it was built for, how AutoLeds_Update unpacks a status
 * reply into LED flags, and how FrontPanelDisplay_Update turns the display buffer into lit and
 * unlit rectangles. Query objects are built with Activator, so each test reaches a constructor by
 * the argument types it passes. Amplifier replies come from a scripted connection, so no hardware
 * is needed.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Sydelin;
using Xunit;

namespace AmplifierControl.Tests
{
    /// <summary>The rules the Auto and Front Panel jobs rest on.</summary>
    public class RuleTests
    {
        /// <summary>
        /// Query is a non-public nested type found by name; if it were renamed or made public this
        /// would be null and every Query test would fail when creating one.
        /// </summary>
        static readonly Type QueryType = typeof(Form1).GetNestedType("Query", System.Reflection.BindingFlags.NonPublic);

        /// <summary>
        /// Activator chooses the constructor from the runtime types of args, so (TextBox,
        /// DelegateFunc), (PictureBox, string, bool[]) and (TextBox, TextBox) each reach a
        /// different one.
        /// </summary>
        static object Query(params object[] args) => Activator.CreateInstance(QueryType, args);

        static bool Update(object query, Amplifier amp = null) => (bool)query.Call("Update", amp);

        /// <summary>
        /// AutoLeds_Update fills the array passed as its second argument, so the result is read
        /// back from args[1] after the call.
        /// </summary>
        static bool[] Leds(string resp, int count)
        {
            var args = new object[] { resp, new bool[count] };
            typeof(Form1).Call("AutoLeds_Update", args);
            return (bool[])args[1];
        }

        [Fact]
        public void QueryUpdateWritesByOutputKind()
        {
            var tbx = new TextBox();
            // A TextBox target takes the reply text unchanged, and Update reports success.
            Assert.True(Update(Query(tbx, new Form1.DelegateFunc(() => "12.5"))));
            Assert.Equal("12.5", tbx.Text);

            var cbx = new CheckBox { Enabled = false };
            // The box starts disabled: "1" must check and enable it, "0" must clear and enable it,
            // and any other reply, such as "2", disables it.
            Update(Query(cbx, new Form1.DelegateFunc(() => "1")));
            Assert.True(cbx.Checked && cbx.Enabled);
            Update(Query(cbx, new Form1.DelegateFunc(() => "0")));
            Assert.True(!cbx.Checked && cbx.Enabled);
            Update(Query(cbx, new Form1.DelegateFunc(() => "2")));
            Assert.False(cbx.Enabled);

            var amp = new Amplifier().With(new Scripted { R = { ["F_STATE?"] = "100000001, 000000000, 0000, 0001", ["TEMP?"] = "31.0" } });
            var leds = new bool[26];
            // The reply's groups give 26 LEDs: the set characters at positions 0 and 8 of the
            // first group light LEDs 0 and 8, and the last character of the fourth group lights
            // LED 25.
            Assert.True(Update(Query(new PictureBox(), "F_STATE?", leds), amp));
            Assert.Equal(new[] { 0, 8, 25 }, Enumerable.Range(0, 26).Where(i => leds[i]));

            // When the command comes from a TextBox, its current text is what gets sent; an empty
            // text leaves the output empty.
            var custom = new TextBox { Text = "TEMP?" };
            Update(Query(tbx, custom), amp);
            Assert.Equal("31.0", tbx.Text);
            custom.Text = "";
            Update(Query(tbx, custom), amp);
            Assert.Equal("", tbx.Text);
        }

        [Theory]
        [InlineData("Error: UNRECOGNISED COMMAND", true, 1)]            // unsupported: skipped from then on
        [InlineData("Error: No Listeners on the GPIB", true, 2)]        // not there: no error, asked again
        [InlineData("Error: comms timeout", false, 2)]                  // any other error fails the round
        public void QueryUpdateErrorBranches(string reply, bool ok, int asked)
        {
            // Update runs twice on the same query so that n shows whether the second round still
            // calls the delegate; the TextBox must keep "before" because an error reply is never
            // written to it.
            var tbx = new TextBox { Text = "before" };
            int n = 0;
            var q = Query(tbx, new Form1.DelegateFunc(() => { n++; return reply; }));
            Assert.Equal(ok, Update(q));
            Update(q);
            Assert.Equal(asked, n);
            Assert.Equal("before", tbx.Text);
        }

        [Fact]
        public void AutoLedsUpdateUnpacksGroupsOrBlanks()
        {
            // Groups are 9, 9, 4 and 4 characters: the second character of group one is LED 1, the
            // last of group two is LED 17 (9 + 8), the first of group three is LED 18 and the last
            // of group four is LED 25.
            var leds = Leds("010000000, 000000001, 1000, 0001", 26);
            Assert.Equal(new[] { 1, 17, 18, 25 }, Enumerable.Range(0, 26).Where(i => leds[i]));
            // When the groups cannot be unpacked, every entry is set true rather than left partly
            // filled.
            Assert.All(Leds("0101", 26), Assert.True);                                 // reply too short
            Assert.All(Leds("010000000, 000000001, 1000, 0001", 9), Assert.True);      // array too short
        }

        [Fact]
        public void FrontPanelDisplayUpdateMapsBytesToPixels()
        {
            // The 512 bytes form 4 bands of 128 columns, and each byte holds eight vertical pixels
            // with bit 0 on top, each pixel drawn 2×2; byte 129 is band 1, column 1, bit 7, which
            // is row 15 at y 30 and x 2.
            var pixels = new byte[512];
            pixels[0] = 0x01;      // band 0, column 0, top pixel
            pixels[129] = 0x80;    // band 1, column 1, bottom pixel
            var form = new Form1();
            form.Call("FrontPanelDisplay_Update", pixels);
            Assert.Equal(new[] { new Rectangle(0, 0, 2, 2), new Rectangle(2, 30, 2, 2) }, form.Get<Rectangle[]>("litpixels").Where(r => !r.IsEmpty));
            // Each of the 4096 pixels is either lit or unlit, so the other 4094 rectangles must be
            // non-empty in the unlit array.
            Assert.Equal(4096 - 2, form.Get<Rectangle[]>("unlitpixels").Count(r => !r.IsEmpty));
        }
    }
}
