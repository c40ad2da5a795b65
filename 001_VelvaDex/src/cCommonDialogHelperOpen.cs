/*
 * Exposes the Windows Forms open-file dialog to COM clients through a dispatch interface, so
 * late-bound callers such as script or VBA code can set it up and show it. Each instance creates
 * one OpenFileDialog, and every property reads or writes straight through to it without holding
 * any state of its own. A caller sets the options, calls ShowDialog, then reads FileName. Because
 * the same dialog object is kept, values chosen in one call stay as the defaults for the next.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices;

namespace VelvaDex
{
    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated, so COM clients see only the
    /// members of _cCommonDialogHelperOpen. A public member added to the class but not to that
    /// interface stays invisible to them.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [ComVisible(true)]
    [Guid(cCommonDialogHelperOpen.ClassId)]
    [Microsoft.VisualBasic.ComClass(cCommonDialogHelperOpen.ClassId, cCommonDialogHelperOpen.InterfaceId, cCommonDialogHelperOpen.EventsId)]
    public class cCommonDialogHelperOpen : cCommonDialogHelperOpen._cCommonDialogHelperOpen
    {

        #region "Define COM Identifiers"

        // These  identify the class, its default interface and event interface.
        public const string ClassId = "9ac7c9c4-d09e-430e-ad23-e5438c2c4237";
        /// <summary>
        /// Registered COM clients find the class and its interface by these GUIDs, so changing any
        /// of them breaks existing registrations until the component is registered again.
        /// </summary>
        public const string InterfaceId = "cfca1c58-8287-4e20-9b2f-5d3964bf9758";
        public const string EventsId = "298fbe61-9bde-4428-8ddd-5cbc80603760";
        /// <summary>
        /// Late-bound callers invoke members by the dispatch IDs below. Each property uses the same
        /// ID for its get and its set, and renumbering changes which member an already-compiled
        /// client reaches.
        /// </summary>
        [ComVisible(true)]
        [Guid(InterfaceId)]
        public interface _cCommonDialogHelperOpen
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
            bool ReadOnlyChecked { [DispId(10)] get; [DispId(10)] set; }

            [ComVisible(true)]
            [DispId(11)]
            bool RestoreDirectory { [DispId(11)] get; [DispId(11)] set; }

            [ComVisible(true)]
            [DispId(12)]
            bool ShowReadOnly { [DispId(12)] get; [DispId(12)] set; }

            [ComVisible(true)]
            [DispId(13)]
            bool ShowHelp { [DispId(13)] get; [DispId(13)] set; }

            [ComVisible(true)]
            [DispId(14)]
            int ShowDialog();
        }


        #endregion

        /// <summary>
        /// Assigned once in the constructor and never replaced, so it is non-null for the object's
        /// lifetime and every property shares it.
        /// </summary>
        private OpenFileDialog m_OpenFileDialog;

        public cCommonDialogHelperOpen()
        {
            m_OpenFileDialog = new OpenFileDialog();
        }

        [ComVisible(true)]
        public string DefaultExt
        {
            get { return m_OpenFileDialog.DefaultExt; }
            set { m_OpenFileDialog.DefaultExt = value; }
        }

        [ComVisible(true)]
        public string Filter
        {
            get { return m_OpenFileDialog.Filter; }
            // The dialog checks the string when it is set: it must be description and pattern
            // pairs separated by '|', such as "Text files|*.txt|All files|*.*". A malformed value
            // makes the setter throw ArgumentException, which reaches the COM caller as an error.
            set { m_OpenFileDialog.Filter = value; }
        }

        [ComVisible(true)]
        public string Title
        {
            get { return m_OpenFileDialog.Title; }
            set { m_OpenFileDialog.Title = value; }
        }

        [ComVisible(true)]
        public string FileName
        {
            get { return m_OpenFileDialog.FileName; }
            set { m_OpenFileDialog.FileName = value; }
        }

        [ComVisible(true)]
        public string InitialDirectory
        {
            get { return m_OpenFileDialog.InitialDirectory; }
            set { m_OpenFileDialog.InitialDirectory = value; }
        }

        [ComVisible(true)]
        public int FilterIndex
        {
            get { return m_OpenFileDialog.FilterIndex; }
            // One-based index into the Filter pairs; with the example filter above, 2 selects "All
            // files".
            set { m_OpenFileDialog.FilterIndex = value; }
        }

        [ComVisible(true)]
        public bool AddExtension
        {
            get { return m_OpenFileDialog.AddExtension; }
            set { m_OpenFileDialog.AddExtension = value; }
        }

        [ComVisible(true)]
        public bool CheckFileExists
        {
            get { return m_OpenFileDialog.CheckFileExists; }
            set { m_OpenFileDialog.CheckFileExists = value; }
        }

        [ComVisible(true)]
        public bool CheckPathExists
        {
            get { return m_OpenFileDialog.CheckPathExists; }
            set { m_OpenFileDialog.CheckPathExists = value; }
        }

        [ComVisible(true)]
        public bool ReadOnlyChecked
        {
            get { return m_OpenFileDialog.ReadOnlyChecked; }
            set { m_OpenFileDialog.ReadOnlyChecked = value; }
        }

        [ComVisible(true)]
        public bool RestoreDirectory
        {
            get { return m_OpenFileDialog.RestoreDirectory; }
            set { m_OpenFileDialog.RestoreDirectory = value; }
        }

        [ComVisible(true)]
        public bool ShowReadOnly
        {
            get { return m_OpenFileDialog.ShowReadOnly; }
            set { m_OpenFileDialog.ShowReadOnly = value; }
        }

        [ComVisible(true)]
        public bool ShowHelp
        {
            get { return m_OpenFileDialog.ShowHelp; }
            set { m_OpenFileDialog.ShowHelp = value; }
        }

        [ComVisible(true)]
        public int ShowDialog()
        {
            // The DialogResult is cast to its underlying integer, so COM callers compare numbers:
            // 1 means the user confirmed (OK) and 2 means cancelled. Check for 1 before using
            // FileName.
            return (int)m_OpenFileDialog.ShowDialog();
        }


    }

}
