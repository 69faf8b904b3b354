using System;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

// Stand-in for Crownwood DotNetMagic's TabControl (outside code that cannot be had): a Windows Forms
// TabControl holding DotNetMagic TabPages, reporting each change of tab with the page left and the
// page chosen, and asking to close a tab when it is middle-clicked.
namespace Crownwood.DotNetMagic.Controls
{
    public delegate void SelectTabHandler(TabControl sender, TabPage oldPage, TabPage newPage);

    public class TabControl : System.Windows.Forms.TabControl
    {
        private readonly TabPageCollection pages;
        private TabPage current;

        public event SelectTabHandler SelectionChanged;
        public event EventHandler ClosePressed;

        public TabControl()
        {
            pages = new TabPageCollection(base.TabPages);
            ShowToolTips = true;
        }

        public new TabPageCollection TabPages
        {
            get { return pages; }
        }

        /// <summary>
        /// Kept for the caller; the Windows Forms tabs draw the same in every style.
        /// </summary>
        public VisualStyle Style { get; set; }

        /// <summary>
        /// Kept for the caller; the tabs that do not fit are reached by the Windows Forms scroll
        /// arrows.
        /// </summary>
        public bool ShowDropSelect { get; set; }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            TabPage oldPage = current;
            current = SelectedTab as TabPage;
            if (oldPage != current && SelectionChanged != null)
                SelectionChanged(this, oldPage, current);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Middle)
                return;
            for (int i = 0; i < pages.Count; i++)
            {
                if (GetTabRect(i).Contains(e.Location))
                {
                    SelectedIndex = i;
                    if (ClosePressed != null)
                        ClosePressed(this, EventArgs.Empty);
                    return;
                }
            }
        }

        public new class TabPageCollection
        {
            private readonly System.Windows.Forms.TabControl.TabPageCollection pages;

            public TabPageCollection(System.Windows.Forms.TabControl.TabPageCollection pages)
            {
                this.pages = pages;
            }

            public TabPage this[int index]
            {
                get { return (TabPage)pages[index]; }
            }

            public int Count
            {
                get { return pages.Count; }
            }

            public void Add(TabPage page)
            {
                pages.Add(page);
            }

            public void Clear()
            {
                pages.Clear();
            }
        }
    }
}
