/*
 * Wraps the Windows Forms save-file dialog for COM callers in the same way as the open-file
 * helper. A single SaveFileDialog created per instance holds all the state, each property forwards
 * to it, and ShowDialog returns the result as a number. Callers set Filter, DefaultExt and the
 * prompt flags, call ShowDialog, and then read FileName for the path to write. The dispatch
 * interface is declared at the end of the class, and its IDs are numbered separately from the open
 * helper, so the same property name can have a different ID in each.
 */
using System;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices;

namespace VelvaDex
{
    /// <summary>
    /// No class interface is generated, so only _cCommonDialogHelperSave is exposed to COM. A
    /// member must be added to both the class and that interface before late-bound clients can call
    /// it.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [ComVisible(true)]
    [Guid(cCommonDialogHelperSave.ClassId)]
    [Microsoft.VisualBasic.ComClass(cCommonDialogHelperSave.ClassId, cCommonDialogHelperSave.InterfaceId, cCommonDialogHelperSave.EventsId)]
    public class cCommonDialogHelperSave : cCommonDialogHelperSave._cCommonDialogHelperSave
    {

        #region "COM Class GUIDs"

        // These  identify the class, its default interface and event interface.
        public const string ClassId = "965482E2-FA9C-4da3-9D4D-3BF9242D6F80";
        /// <summary>
        /// Changing these GUIDs invalidates existing COM registrations and any client bound to the
        /// old identifiers.
        /// </summary>
        public const string InterfaceId = "8B0255CD-4992-4fbf-B4BF-9ABC35207153";
        public const string EventsId = "D3E884E2-B4A6-4515-ABC9-0A46FBBE9014";
        #endregion

        /// <summary>
        /// Assigned once in the constructor, so the options a caller sets persist across repeated
        /// ShowDialog calls on the same object.
        /// </summary>
        private SaveFileDialog m_SaveFileDialog;


        public cCommonDialogHelperSave()
        {
            m_SaveFileDialog = new SaveFileDialog();
        }


        [ComVisible(true)]
        public string DefaultExt
        {
            get { return m_SaveFileDialog.DefaultExt; }
            // Works together with AddExtension: when that is true and the user types a name
            // without an extension, the dialog appends this one. For example, "report" with
            // DefaultExt "txt" comes back as "report.txt".
            set { m_SaveFileDialog.DefaultExt = value; }
        }

        [ComVisible(true)]
        public string Filter
        {
            get { return m_SaveFileDialog.Filter; }
            set { m_SaveFileDialog.Filter = value; }
        }

        [ComVisible(true)]
        public string Title
        {
            get { return m_SaveFileDialog.Title; }
            set { m_SaveFileDialog.Title = value; }
        }

        [ComVisible(true)]
        public string FileName
        {
            get { return m_SaveFileDialog.FileName; }
            set { m_SaveFileDialog.FileName = value; }
        }

        [ComVisible(true)]
        public string InitialDirectory
        {
            get { return m_SaveFileDialog.InitialDirectory; }
            set { m_SaveFileDialog.InitialDirectory = value; }
        }

        [ComVisible(true)]
        public int FilterIndex
        {
            get { return m_SaveFileDialog.FilterIndex; }
            set { m_SaveFileDialog.FilterIndex = value; }
        }

        [ComVisible(true)]
        public bool AddExtension
        {
            get { return m_SaveFileDialog.AddExtension; }
            set { m_SaveFileDialog.AddExtension = value; }
        }

        [ComVisible(true)]
        public bool CheckFileExists
        {
            get { return m_SaveFileDialog.CheckFileExists; }
            // Setting this to true makes the dialog reject names of files that do not exist yet,
            // which rules out saving to a new file.
            set { m_SaveFileDialog.CheckFileExists = value; }
        }

        [ComVisible(true)]
        public bool CheckPathExists
        {
            get { return m_SaveFileDialog.CheckPathExists; }
            set { m_SaveFileDialog.CheckPathExists = value; }
        }

        [ComVisible(true)]
        public bool RestoreDirectory
        {
            get { return m_SaveFileDialog.RestoreDirectory; }
            set { m_SaveFileDialog.RestoreDirectory = value; }
        }

        [ComVisible(true)]
        public bool CreatePrompt
        {
            get { return m_SaveFileDialog.CreatePrompt; }
            // When true, the dialog asks for confirmation before it accepts the name of a file
            // that does not exist yet.
            set { m_SaveFileDialog.CreatePrompt = value; }
        }

        [ComVisible(true)]
        public bool OverwritePrompt
        {
            get { return m_SaveFileDialog.OverwritePrompt; }
            // When true, choosing an existing file brings up a confirmation before the dialog
            // accepts it, so the caller does not need its own overwrite check.
            set { m_SaveFileDialog.OverwritePrompt = value; }
        }

        [ComVisible(true)]
        public bool ValidateNames
        {
            get { return m_SaveFileDialog.ValidateNames; }
            set { m_SaveFileDialog.ValidateNames = value; }
        }

        [ComVisible(true)]
        public bool ShowHelp
        {
            get { return m_SaveFileDialog.ShowHelp; }
            set { m_SaveFileDialog.ShowHelp = value; }
        }

        [ComVisible(true)]
        public int ShowDialog()
        {
            // Returns the DialogResult as its integer value: 1 when the user confirmed a name and
            // 2 when the user cancelled. Check for 1 before using FileName.
            return (int)m_SaveFileDialog.ShowDialog();
        }


        /// <summary>
        /// Compiled late-bound clients call members by these IDs. RestoreDirectory is 10 here but
        /// 11 in the open helper, so code written against one helper cannot assume the other's
        /// numbers.
        /// </summary>
        [ComVisible(true)]
        [Guid(InterfaceId)]
        public interface _cCommonDialogHelperSave
        {
            [ComVisible(true)]
            [DispId(1)]
            string DefaultExt { [DispId(1)] get; [DispId(1)] set; }

            [ComVisible(true)]
            [DispId(2)]
            string Filter { [DispId(2)] get; [DispId(2)] set; }

            [ComVisible(true)]
            [DispId(3)]
            string Title { [DispId(3)] get; [DispId(3)] set; }
            [ComVisible(true)]
            [DispId(4)]
            string FileName { [DispId(4)] get; [DispId(4)] set; }

            [ComVisible(true)]
            [DispId(5)]
            string InitialDirectory { [DispId(5)] get; [DispId(5)] set; }

            [ComVisible(true)]
            [DispId(6)]
            int FilterIndex { [DispId(6)] get; [DispId(6)] set; }

            [ComVisible(true)]
            [DispId(7)]
            bool AddExtension { [DispId(7)] get; [DispId(7)] set; }

            [ComVisible(true)]
            [DispId(8)]
            bool CheckFileExists { [DispId(8)] get; [DispId(8)] set; }

            [ComVisible(true)]
            [DispId(9)]
            bool CheckPathExists { [DispId(9)] get; [DispId(9)] set; }
            [ComVisible(true)]
            [DispId(10)]
            bool RestoreDirectory { [DispId(10)] get; [DispId(10)] set; }

            [ComVisible(true)]
            [DispId(11)]
            bool CreatePrompt { [DispId(11)] get; [DispId(11)] set; }

            [ComVisible(true)]
            [DispId(12)]
            bool OverwritePrompt { [DispId(12)] get; [DispId(12)] set; }

            [ComVisible(true)]
            [DispId(13)]
            bool ValidateNames { [DispId(13)] get; [DispId(13)] set; }

            [ComVisible(true)]
            [DispId(14)]
            bool ShowHelp { [DispId(14)] get; [DispId(14)] set; }

            [ComVisible(true)]
            [DispId(15)]
            int ShowDialog();
        }

    }

}
