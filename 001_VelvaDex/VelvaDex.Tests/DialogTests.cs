/*
 * Tests the open and save dialog helpers by showing each real modal dialog and closing it with a
 * timer, then checking the returned code and file name, and that filters whose '|'-separated parts
 * come in odd numbers throw.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace VelvaDex.Tests
{
    public class DialogTests
    {
        // Closes every open form once the dialog's message loop runs, as a user's Cancel would.
        static int ShowAndCancel(Func<int> showDialog)
        {
            // A Windows Forms timer ticks on the UI thread, so it fires while the modal dialog
            // pumps messages; it repeats every 300 ms until disposed after showDialog returns.
            using (var timer = new Timer { Interval = 300 })
            {
                timer.Tick += (s, e) => { foreach (var f in Application.OpenForms.Cast<Form>().ToArray()) f.Close(); };
                timer.Start();
                return showDialog();
            }
        }

        [Fact]
        public void OpenDialogClosedWithoutAFileReturnsCancel()
        {
            var dlg = new cCommonDialogHelperOpen { Title = "Open", Filter = "Text (*.txt)|*.txt", DefaultExt = "txt" };
            // The tests expect 2 from a dialog closed without choosing a file.
            Assert.Equal(2, ShowAndCancel(dlg.ShowDialog));
            Assert.Equal("", dlg.FileName);
        }

        [Fact]
        public void SaveDialogClosedWithoutAFileReturnsCancel()
        {
            var dlg = new cCommonDialogHelperSave { Title = "Save", Filter = "Text (*.txt)|*.txt", DefaultExt = "txt" };
            Assert.Equal(2, ShowAndCancel(dlg.ShowDialog));
        }

        [Fact]
        public void FilterWithAnOddNumberOfPartsIsRefused()
        {
            // One part and three parts are both odd, so both setters must throw.
            Assert.Throws<ArgumentException>(() => new cCommonDialogHelperOpen().Filter = "Text (*.txt)");
            Assert.Throws<ArgumentException>(() => new cCommonDialogHelperSave().Filter = "a|b|c");
        }
    }
}
