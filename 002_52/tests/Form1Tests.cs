/*
 * Drives Form1 through its controls while it is shown, pumping messages with Application.DoEvents
 * in loops bounded by deadlines. A WinForms timer finds and closes any modal window, while the
 * blocking call that opened it waits. xUnit creates the class anew for each test, and Dispose
 * disposes that test's form. Some tests change Environment.CurrentDirectory to a new temporary
 * folder and leave it there.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using レッスン5_2.My;
using Xunit;

namespace レッスン5_2
{
    public class Form1Tests : IDisposable
    {
        /// <summary>
        /// The previous test disposed its form, so CreateInstance builds a fresh Form1 here, and
        /// every test starts from that form's defaults.
        /// </summary>
        private readonly Form1 form = MyProject.Forms.Form1;

        public Form1Tests()
        {
            form.Show();
        }

        public void Dispose()
        {
            form.Dispose();
        }

        // Runs act; the first modal window that opens meanwhile is handed to onDialog, which
        // must close it.
        private void WhileModal(Action<Form> onDialog, Action act)
        {
            using (var timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    // The last entry in Application.OpenForms is taken as the newest window. While
                    // only Form1 is open, the tick returns and polling continues every 50 ms.
                    Form dialog = Application.OpenForms[Application.OpenForms.Count - 1];
                    if (dialog == form)
                        return;
                    // Stopping before onDialog runs ensures the handler acts once, on the first
                    // dialog only.
                    timer.Stop();
                    onDialog(dialog);
                };
                timer.Start();
                // act blocks inside a modal loop, which still delivers Timer ticks, so onDialog
                // runs on the UI thread while act waits.
                act();
            }
        }

        [Fact]
        public void StartShowsFrames1To20ThenFrame1AndStopHaltsThem()
        {
            // Each test writes to a new random folder, so runs never share frame files.
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            // Frame n is n pixels wide, so the width tells which frame is shown.
            for (int n = 1; n <= 20; n++)
                using (var frame = new Bitmap(n, 1))
                    frame.Save(Path.Combine(folder, "ANIME" + n + ".BMP"), ImageFormat.Bmp);
            Environment.CurrentDirectory = folder;
            var shown = new List<int>();
            var images = new List<Image>();
            // This handler is attached after the form's own Tick handler, so it sees the image
            // that tick has just set.
            form.Timer1.Tick += (s, e) =>
            {
                shown.Add(form.PictureBox1.Image.Width);
                images.Add(form.PictureBox1.Image);
            };
            // A speed of 1 gives a 1 ms interval, so 21 ticks arrive quickly, and the 20 second
            // deadline bounds the wait.
            form.TextBox1.Text = "1";

            Assert.False(form.ToolStripButton1.Enabled);
            form.ToolStripButton2.PerformClick();
            Assert.False(form.ToolStripButton2.Enabled);
            Assert.True(form.ToolStripButton1.Enabled);
            for (DateTime end = DateTime.Now.AddSeconds(20); shown.Count < 21 && DateTime.Now < end;)
                Application.DoEvents();
            // 21 ticks show frames 1 to 20 and then wrap back to frame 1.
            Assert.Equal(new[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 1 }, shown.GetRange(0, 21));
            // A frame is released once the next one replaces it.
            Assert.Throws<ArgumentException>(() => images[0].Width);

            form.ToolStripButton1.PerformClick();
            Assert.True(form.ToolStripButton2.Enabled);
            Assert.False(form.ToolStripButton1.Enabled);
            int count = shown.Count;
            // After stopping, 200 ms of message pumping must add no ticks.
            for (DateTime end = DateTime.Now.AddMilliseconds(200); DateTime.Now < end;)
                Application.DoEvents();
            Assert.Equal(count, shown.Count);
        }

        [Fact]
        public void MissingFrameStopsTheAnimationWithOneCaution()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            Environment.CurrentDirectory = folder;
            form.TextBox1.Text = "1";
            string caption = null;
            // The folder is empty, so the first frame load fails, and the caution window is closed
            // by the helper.
            WhileModal(dialog => { caption = dialog.Text; dialog.Close(); }, () =>
            {
                form.ToolStripButton2.PerformClick();
                for (DateTime end = DateTime.Now.AddSeconds(5); caption == null && DateTime.Now < end;)
                    Application.DoEvents();
            });
            // Extra pumping gives time for any further caution window to appear before
            // Assert.Single checks that only Form1 remains.
            for (DateTime end = DateTime.Now.AddMilliseconds(200); DateTime.Now < end;)
                Application.DoEvents();
            Assert.Equal("Caution", caption);
            Assert.Single(Application.OpenForms);
            Assert.False(form.Timer1.Enabled);
            Assert.True(form.ToolStripButton2.Enabled);
            Assert.False(form.ToolStripButton1.Enabled);
        }

        [Fact]
        public void TypedSpeedSetsIntervalAndBarClampedTo1To300()
        {
            // Setting Text runs Form1's check at once, so the asserts can follow directly: 999
            // becomes 300 and -5 becomes 1.
            form.TextBox1.Text = "250";
            Assert.Equal(250, form.Timer1.Interval);
            Assert.Equal(250, form.HScrollBar1.Value);
            form.TextBox1.Text = "999";
            Assert.Equal("300", form.TextBox1.Text);
            Assert.Equal(300, form.Timer1.Interval);
            form.TextBox1.Text = "-5";
            Assert.Equal("1", form.TextBox1.Text);
            Assert.Equal(1, form.Timer1.Interval);
        }

        [Fact]
        public void EmptyZeroOrNonNumericSpeedShowsCautionAndSetsBarTo1()
        {
            foreach (string input in new[] { "", "0", "abc" })
            {
                // Resetting to 100 before each input makes the change to a bar value of 1
                // observable every time.
                form.TextBox1.Text = "100";
                string caption = null;
                WhileModal(dialog => { caption = dialog.Text; dialog.Close(); }, () => form.TextBox1.Text = input);
                Assert.Equal("Caution", caption);
                Assert.Equal(1, form.HScrollBar1.Value);
                Assert.Equal("1", form.TextBox1.Text);
                Assert.Equal(1, form.Timer1.Interval);
            }
        }

        [Fact]
        public void ScrollBarSetsTextAndInterval()
        {
            // This is the reverse direction: moving the bar rewrites both the text and the
            // interval.
            form.HScrollBar1.Value = 42;
            Assert.Equal("42", form.TextBox1.Text);
            Assert.Equal(42, form.Timer1.Interval);
        }

        [Fact]
        public void SpeedDialogOkAppliesValueThroughMainFormCheck()
        {
            string opened = null;
            WhileModal(dialog =>
            {
                var speed = (Form2)dialog;
                opened = speed.TextBox1.Text;
                speed.TextBox1.Text = "999";
                speed.Button1.PerformClick();
            }, form.設定ToolStripMenuItem.PerformClick);
            // A fresh Form1 starts at 100, and the dialog shows that value when it opens.
            Assert.Equal("100", opened);
            Assert.Equal("300", form.TextBox1.Text);
            Assert.Equal(300, form.HScrollBar1.Value);
            Assert.Equal(300, form.Timer1.Interval);
        }

        [Fact]
        public void SpeedDialogCancelLeavesSpeedAsItWas()
        {
            form.TextBox1.Text = "50";
            string opened = null;
            WhileModal(dialog =>
            {
                var speed = (Form2)dialog;
                opened = speed.TextBox1.Text;
                speed.TextBox1.Text = "7";
                // Button2 has no Click handler, so its Cancel result closes the dialog without
                // touching Form1.
                speed.Button2.PerformClick();
            }, form.設定ToolStripMenuItem.PerformClick);
            Assert.Equal("50", opened);
            Assert.Equal("50", form.TextBox1.Text);
            Assert.Equal(50, form.Timer1.Interval);
        }

        [Fact]
        public void ExitMenuAndToolbarButtonCloseTheForm()
        {
            // After this form is disposed, MyProject.Forms.Form1 creates a new one, which the
            // class's Dispose later disposes.
            form.終了XToolStripMenuItem.PerformClick();
            Assert.True(form.IsDisposed);
            Form1 next = MyProject.Forms.Form1;
            next.Show();
            next.ToolStripButton3.PerformClick();
            Assert.True(next.IsDisposed);
        }
    }
}
