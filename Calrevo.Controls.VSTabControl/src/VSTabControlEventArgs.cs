using System;
using System.Windows.Forms;

namespace Calrevo.Controls
{
    /// <summary>
    /// Provides data for a tab click on the VSTabControl.
    /// </summary>
    public class VSTabControlEventArgs : EventArgs
    {
        #region Properties

        /// <summary>
        /// Gets the index of the tab that was clicked.
        /// </summary>
        public int ClickedTabIndex
        {
            get { return clickedIndex; }
        }
        /// <summary>
        /// Gets the ToolStripButton that was clicked.
        /// </summary>
        public ToolStripButton Source
        {
            // Returns the same button instance the constructor received.
            get { return sourceControl; }
        }

        #endregion Properties

        #region Constructor

        /// <summary>
        /// Creates a new instance of the VSTabControlEventArgs class.
        /// </summary>
        /// <param name="Index">The index of the tab that was clicked.</param>
        /// <param name="Source">The ToolStripButton that was clicked.</param>
        public VSTabControlEventArgs(int Index, ToolStripButton Source)
        {
            // The index is stored as passed, with no range check, so listeners should not assume
            // it is a valid tab position. The -1 field default is always overwritten here, since
            // this is the only constructor.
            this.clickedIndex = Index;
            // Source is not checked for null, so a null button passes through to listeners
            // unchanged.
            this.sourceControl = Source;
        }

        #endregion Constructor

        #region Local definitions

        /// <summary>
        /// Index of the tab that was clicked.
        /// </summary>
        private Int32 clickedIndex = -1;
        /// <summary>
        /// The ToolStripButton that was clicked.
        /// </summary>
        private ToolStripButton sourceControl;

        #endregion Local definitions
    }
}
