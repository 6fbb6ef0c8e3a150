/*
 * Hosts a set of controls as tabs by switching between two overlapping children of the same size.
 * A BSingleTabPanel holds the control directly when there is exactly one, and a TabControl holds
 * the controls in TabPages when there are several. The shared state is a list of control/TabPage
 * pairs; its order matches the TabControl's pages, and a control's page is null while it sits in
 * single mode. InsertTab and RemoveTab move the remaining control between the two hosts whenever
 * the count crosses one, then show one child and hide the other. Selection, index and caption
 * changes are routed through the list to the TabControl.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using REX.Common;
using Autodesk.REX.Common;

using REX.Bridges.Common.Resources.Dialogs.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// 选项卡面板用户控件。
    /// </summary>
    public class BTabPanel : BPanel
    {
        #region --- cls/Constructor ---
        
        /// <summary>
        /// 选项卡面板用户控件。
        /// </summary>
        public BTabPanel()
        {
            #region --- Initialize ---

            this._InitializeComponentCore();

            #endregion
        }

        #endregion

        #region --- fld/Private ---

        /// <summary>
        /// Holds the only control when TabCount is 1. It shares position, size and anchoring with
        /// _TabControlCore, and InsertTab or RemoveTab make only one of the two visible.
        /// </summary>
        private BSingleTabPanel _SingleTabPanelCore = null;
        private TabControl _TabControlCore = null;

        /// <summary>
        /// Each entry pairs a hosted control with its TabPage, or with null while that control is
        /// in single mode. List order is the tab order used by GetTab and Tabs, and the list is
        /// created lazily by InnerListCore.
        /// </summary>
        private List<KeyValuePair<Control, TabPage>> _InnerListCore = null;
        /// <summary>
        /// Cached reference to _TabControlCore.TabPages, filled lazily by OwnerTabPagesCore.
        /// </summary>
        private TabControl.TabPageCollection _OwnerTabPagesCore = null;

        #endregion

        #region --- cls/Static ---

        /// <summary>
        /// 获取不带有阴影的有效大小。
        /// </summary>
        /// <param name="size">原始大小。</param>
        /// <returns>不带有阴影的大小。</returns>
        public static Size GetSizeForNoShadow(Size size)
        {
            // The size grows only when visual styles are active; otherwise, and for any major
            // version other than 5 or 6, the input is returned unchanged. Example: 300x200 with
            // major version 6 gives 302x201, and with major version 5 gives 302x202.
            if (Application.RenderWithVisualStyles)
            {
                switch (Environment.OSVersion.Version.Major)
                {
                    case 6:
                        {
                            // Windows Vista / 7

                            return new Size(size.Width + 2, size.Height + 1);
                        }
                    case 5:
                        {
                            // Windows XP

                            return new Size(size.Width + 2, size.Height + 2);
                        }
                }
            }

            return size;
        }

        #endregion

        #region --- met/Private ---

        private void _InitializeComponentCore()
        {
            #region --- Initialize ---

            this._TabControlCore = new TabControl();
            this._SingleTabPanelCore = new BSingleTabPanel();

            #endregion

            #region --- Body ---

            // Layout is suspended while both children are configured and added;
            // ResumeLayout(false) then resumes without forcing an immediate layout pass.
            this.SuspendLayout();

            this._TabControlCore.Anchor =
                AnchorStyles.Top | AnchorStyles.Bottom |
                AnchorStyles.Left | AnchorStyles.Right;
            this._TabControlCore.Location = Point.Empty;
            this._TabControlCore.Name = "_TabControlCore";
            // Both children start at the origin with the enlarged size, so they overlap fully;
            // OnSizeChanged and OnVisibleChanged keep them in step afterwards.
            this._TabControlCore.Size = GetSizeForNoShadow(this.Size);

            this._SingleTabPanelCore.Anchor =
                AnchorStyles.Top | AnchorStyles.Bottom |
                AnchorStyles.Left | AnchorStyles.Right;
            this._SingleTabPanelCore.Location = Point.Empty;
            this._SingleTabPanelCore.Name = "_SingleTabControl";
            this._SingleTabPanelCore.Size = GetSizeForNoShadow(this.Size);

            // Neither child is hidden here, so with no tabs both keep their default visibility
            // until the first InsertTab or RemoveTab sets it.
            this.Controls.Add(this._SingleTabPanelCore);
            this.Controls.Add(this._TabControlCore);

            this.ResumeLayout(false);

            #endregion
        }

        #endregion
        
        #region --- met/Protected ---

        /// <summary>
        /// 引发 <see cref="E:System.Windows.Forms.Control.SizeChanged"/> 事件。
        /// </summary>
        /// <param name="e">包含事件数据的 <see cref="T:System.EventArgs"/>。</param>
        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);

            #region --- Body ---

            // Resizing both children is wrapped in the inherited BeginUpdate/EndUpdate pair, with
            // a refresh on the closing call.
            this.BeginUpdate();

            Size size = GetSizeForNoShadow(this.Size);

            // Sizes are compared first so that an unchanged size is not assigned again.
            if (this._SingleTabPanelCore.Size != size)
            {
                this._SingleTabPanelCore.Size = size;
            }

            if (this._TabControlCore.Size != size)
            {
                this._TabControlCore.Size = size;
            }

            this.EndUpdate(true);

            #endregion
        }

        /// <summary>
        /// 引发 <see cref="E:System.Windows.Forms.Control.VisibleChanged"/> 事件。
        /// </summary>
        /// <param name="e">包含事件数据的 <see cref="T:System.EventArgs"/>。</param>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            #region --- Body ---

            // Sizes are resynced only when the panel becomes visible; hiding it leaves the
            // children alone.
            if (this.Visible)
            {
                this.BeginUpdate();

                Size size = GetSizeForNoShadow(this.Size);

                if (this._SingleTabPanelCore.Size != size)
                {
                    this._SingleTabPanelCore.Size = size;
                }

                if (this._TabControlCore.Size != size)
                {
                    this._TabControlCore.Size = size;
                }

                this.EndUpdate(true);
            }

            #endregion
        }

        #endregion

        #region --- met/Methodus ---

        /// <summary>
        /// 添加多个标签页。
        /// </summary>
        /// <param name="items">指定的用户控件集合。</param>
        public virtual void AddTab(params Control[] items)
        {
            #region --- Body ---

            // A null array or null entries are skipped. Each remaining control is appended in
            // order through AddTab(Control), and InsertTab ignores any control already present.
            if (items != null)
            {
                foreach (Control item in items)
                {
                    if (item != null)
                    {
                        this.AddTab(item);
                    }
                }
            }

            #endregion
        }

        /// <summary>
        /// 添加标签页。
        /// </summary>
        /// <param name="item">指定的用户控件。</param>
        public virtual void AddTab(Control item)
        {
            #region --- Body ---

            // Appending uses TabCount as the index, which is one past the last entry.
            this.InsertTab(this.TabCount, item);

            #endregion
        }

        /// <summary>
        /// 插入标签页。
        /// </summary>
        /// <param name="index">索引值。</param>
        /// <param name="item">指定的用户控件。</param>
        public virtual void InsertTab(int index, Control item)
        {
            #region --- Body ---

            // A control already in the list makes the whole call a no-op, so it is never added or
            // subscribed twice; the scan stops at the first reference match.
            bool existed = false;

            foreach (KeyValuePair<Control, TabPage> page in this.InnerListCore)
            {
                if (page.Key == item)
                {
                    existed = true;
                }

                if (existed)
                {
                    break;
                }
            }

            if (!existed)
            {
                // item must be non-null from here on. The handler keeps the TabPage caption equal
                // to the control's Text.
                item.TextChanged += new EventHandler(this.OnControlTextChanged);

                KeyValuePair<Control, TabPage> pair = new KeyValuePair<Control, TabPage>();

                // Exactly one entry means the list is in single mode. That control is taken out of
                // the single panel, wrapped in a new TabPage captioned with its current Text, and
                // re-added as the first page, so both controls end up as pages.
                if (this.InnerListCore.Count == 1)
                {
                    pair = this.InnerListCore[0];

                    this.InnerListCore.RemoveAt(0);

                    pair = new KeyValuePair<Control, TabPage>(pair.Key, new TabPage(pair.Key.Text));

                    pair.Key.Dock = DockStyle.Fill;
                    pair.Key.Parent = pair.Value;

                    pair.Value.Padding = BDefaultValue.Forms.BSingleTabPanel.BPadding;
                    pair.Value.UseVisualStyleBackColor = true;

                    this.InnerListCore.Add(pair);

                    this.OwnerTabPagesCore.Add(pair.Value);
                }

                // After the migration above, the count is at least 1 whenever a control already
                // existed, so this branch handles every insert except the first. index must lie
                // between 0 and the list count, as List.Insert requires. Example: with tab A
                // alone, AddTab(B) calls InsertTab(1, B); A moves to page 0, B is inserted at list
                // index 1, and the TabControl gets pages [A, B].
                if (this.InnerListCore.Count > 0)
                {
                    pair = new KeyValuePair<Control, TabPage>(item, new TabPage(item.Text));

                    pair.Key.Dock = DockStyle.Fill;
                    pair.Key.Parent = pair.Value;

                    pair.Value.Padding = BDefaultValue.Forms.BSingleTabPanel.BPadding;
                    pair.Value.UseVisualStyleBackColor = true;

                    this.InnerListCore.Insert(index, pair);

                    // The TabPages collection is appended to when index is at its end and inserted
                    // into otherwise, which keeps its order equal to the list.
                    if (index < this.OwnerTabPagesCore.Count)
                    {
                        this.OwnerTabPagesCore.Insert(index, pair.Value);
                    }
                    else
                    {
                        this.OwnerTabPagesCore.Add(pair.Value);
                    }
                }
                else
                {
                    // For the first control no TabPage is created; the control is docked directly
                    // inside the single panel.
                    pair = new KeyValuePair<Control, TabPage>(item, null);

                    pair.Key.Dock = DockStyle.Fill;
                    pair.Key.Parent = this._SingleTabPanelCore;

                    this.InnerListCore.Add(pair);
                }

                // Exactly one entry shows the single panel; any other count shows the TabControl.
                bool isSingle = (this.InnerListCore.Count == 1);

                this._SingleTabPanelCore.Visible = isSingle;
                this._TabControlCore.Visible = !isSingle;
            }

            #endregion
        }

        /// <summary>
        /// 清除标签页。
        /// </summary>
        public virtual void ClearTabs()
        {
            #region --- Body ---

            // Handlers are detached while the list still holds the controls; clearing first would
            // leave nothing to enumerate. The visibility of the two children is not changed here.
            foreach (Control e in this.Tabs)
            {
                e.TextChanged -= new EventHandler(this.OnControlTextChanged);
            }

            this.InnerListCore.Clear();
            this.OwnerTabPagesCore.Clear();

            this._SingleTabPanelCore.Controls.Clear();

            #endregion
        }

        /// <summary>
        /// 查找是否存在其内的用户控件。
        /// </summary>
        /// <param name="item">待查找的指定用户控件。</param>
        /// <returns>操作成功时返回 true，否则返回 false。</returns>
        public virtual bool ContainsTab(Control item)
        {
            #region --- Body ---

            // Controls are compared by reference.
            foreach (KeyValuePair<Control, TabPage> page in this.InnerListCore)
            {
                if (page.Key == item)
                {
                    return true;
                }
            }

            return false;

            #endregion
        }

        /// <summary>
        /// 查找指定用户控件包含的标签。
        /// </summary>
        /// <param name="control">用户控件。</param>
        /// <returns>存在时返回指定用户控件，否则返回 null。</returns>
        public virtual Control FindTab(Control control)
        {
            #region --- Body ---

            // Walks up from any nested control until its parent is the single panel or a TabPage
            // owned by this TabControl, so the result is the top-level control that was added as a
            // tab. If the walk reaches a control with no parent, ContainsTab rejects it and null
            // is returned.
            while (control.Parent != null)
            {
                if (control.Parent == this._SingleTabPanelCore ||
                    (control.Parent is TabPage &&
                        control.Parent.Parent == this._TabControlCore))
                {
                    break;
                }

                control = control.Parent;
            }

            if (!this.ContainsTab(control))
            {
                control = null;
            }

            #endregion

            #region --- Return ---

            return control;

            #endregion
        }

        /// <summary>
        /// 移除指定的标签页。
        /// </summary>
        /// <param name="item">待移除的指定用户控件。</param>
        /// <returns>操作成功时返回 true，否则返回 false。</returns>
        public virtual bool RemoveTab(Control item)
        {
            #region --- Declaration ---

            KeyValuePair<Control, TabPage> pair = new KeyValuePair<Control, TabPage>();

            #endregion

            #region --- Body ---

            bool found = false;

            // Finds the pair for item by reference; an unknown control returns false with nothing
            // changed.
            foreach (KeyValuePair<Control, TabPage> page in this.InnerListCore)
            {
                if (page.Key == item)
                {
                    found = true;
                }

                if (found)
                {
                    pair = page;

                    break;
                }
            }

            if (!found)
            {
                return false;
            }

            this.InnerListCore.Remove(pair);

            // A control in single mode has no TabPage, so only its list entry is removed.
            if (pair.Value != null)
            {
                this.OwnerTabPagesCore.Remove(pair.Value);
            }

            item.TextChanged -= new EventHandler(this.OnControlTextChanged);

            bool isSingle = (this.InnerListCore.Count == 1);

            // when remove item, it turns into single mode
            if (isSingle)
            {
                // The survivor's TabPage is dropped from the TabControl, its pair is replaced with
                // one holding a null page, and its control is reparented into the single panel.
                // Example: [A, B] minus B leaves A directly in the single panel, which is then
                // shown.
                pair = this.InnerListCore[0];

                this.OwnerTabPagesCore.Clear();
                this.InnerListCore.RemoveAt(0);

                pair = new KeyValuePair<Control, TabPage>(pair.Key, null);

                pair.Key.Parent = this._SingleTabPanelCore;

                this.InnerListCore.Add(pair);
            }

            // With no entries left the single panel is emptied, and the now pageless TabControl
            // becomes the visible child.
            if (this.InnerListCore.Count == 0)
            {
                this._SingleTabPanelCore.Controls.Clear();
            }
            
            this._SingleTabPanelCore.Visible = isSingle;
            this._TabControlCore.Visible = !isSingle;

            return true;

            #endregion
        }

        /// <summary>
        /// 移除指定的标签页。
        /// </summary>
        /// <param name="index">索引值。</param>
        /// <returns>操作成功时返回 true，否则返回 false。</returns>
        public virtual bool RemoveTab(int index)
        {
            #region --- Declaration ---

            // GetTab returns null for an out-of-range index, and no entry matches null, so the
            // call then returns false.
            Control item = this.GetTab(index);

            #endregion

            #region --- Return ---

            return this.RemoveTab(item);

            #endregion
        }

        /// <summary>
        /// 获取已选择的标签页。
        /// </summary>
        /// <returns>已选择的标签页。</returns>
        protected virtual Control GetSelectedTabCore()
        {
            #region --- Body ---

            // In tabbed mode the selection comes from the TabControl's SelectedTab, matched to its
            // pair. With one control that control is always the selection, and an empty list gives
            // null.
            if (this.InnerListCore.Count > 1)
            {
                foreach (KeyValuePair<Control, TabPage> pair in this.InnerListCore)
                {
                    if (pair.Value == this._TabControlCore.SelectedTab)
                    {
                        return pair.Key;
                    }
                }
            }
            else if (this.InnerListCore.Count > 0)
            {
                return this.InnerListCore[0].Key;
            }

            return null;

            #endregion
        }

        /// <summary>
        /// 设置已选择的标签页，切换内容。
        /// </summary>
        /// <param name="item">已选择的标签页。</param>
        protected virtual void SetSelectedTabCore(Control item)
        {
            #region --- Declaration ---

            KeyValuePair<Control, TabPage> pair = new KeyValuePair<Control, TabPage>();

            #endregion

            #region --- Body ---

            bool found = false;

            foreach (KeyValuePair<Control, TabPage> page in this.InnerListCore)
            {
                if (page.Key == item)
                {
                    found = true;
                }

                if (found)
                {
                    pair = page;

                    break;
                }
            }

            // Change cur

            if (found && pair.Value != null)
            {
                // Only pairs with a TabPage can be selected, so in single mode, or for an unknown
                // control, nothing changes.
                this._TabControlCore.SelectedTab = pair.Value;
            }

            #endregion
        }

        /// <summary>
        /// 控件文本更改处理程序
        /// </summary>
        /// <param name="sender">具有通知链接的 <see cref="Control"/>。</param>
        protected virtual void OnControlTextChanged(object sender, EventArgs e)
        {
            #region --- Body ---

            // Updates the caption of the sender's TabPage. In single mode there is no page, and
            // the current Text is picked up when the control later becomes a page.
            foreach (KeyValuePair<Control, TabPage> pair in this.InnerListCore)
            {
                if (pair.Key == sender)
                {
                    if (pair.Value != null)
                    {
                        pair.Value.Text = pair.Key.Text;
                    }

                    break;
                }
            }

            #endregion
        }

        /// <summary>
        /// 获取已选择的索引值。
        /// </summary>
        /// <returns>已选择的索引值。</returns>
        protected virtual int GetSelectedIndexCore()
        {
            #region --- Body ---

            // One control maps to index 0, several read the TabControl's SelectedIndex, and an
            // empty list gives -1.
            if (this.InnerListCore.Count == 1)
            {
                return 0;
            }
            else if (this.InnerListCore.Count > 1)
            {
                return this._TabControlCore.SelectedIndex;
            }

            return -1;

            #endregion
        }

        /// <summary>
        /// 获取指定索引值的标签页。
        /// </summary>
        /// <param name="index">索引值。</param>
        /// <returns>存在时返回指定的标签页，否则返回 null。</returns>
        public virtual Control GetTab(int index)
        {
            #region --- Body ---

            // Counts through Tabs in list order; a negative index or one at or past TabCount
            // yields null.
            int start = 0;

            foreach (Control page in this.Tabs)
            {
                if (start == index)
                {
                    return page;
                }

                start++;
            }

            return null;

            #endregion
        }

        /// <summary>
        /// 设置已选择的索引值。
        /// </summary>
        /// <param name="value">已选择的索引值。</param>
        protected virtual void SetSelectedIndexCore(int value)
        {
            #region --- Body ---

            // Negative values are ignored, and so are all values in single or empty mode.
            if (value > -1 && this.InnerListCore.Count > 1)
            {
                this._TabControlCore.SelectedIndex = value;
            }

            #endregion
        }

        /// <summary>
        /// 选择指定的标签页。
        /// </summary>
        /// <param name="control">待选择的指定用户控件。</param>
        public virtual void SelectTab(Control control)
        {
            #region --- Body ---

            // Accepts any descendant of a hosted control, which FindTab resolves to its tab; a
            // control outside this panel is ignored.
            control = this.FindTab(control);

            if (control != null)
            {
                this.SetSelectedTabCore(control);
            }

            #endregion
        }

        #endregion

        #region --- evt/Public ---

        /// <summary>
        /// 在更改 <see cref="M:SelectedIndex" /> 属性值之后发生。
        /// </summary>
        public virtual event EventHandler SelectedIndexChanged
        {
            add
            {
                // Handlers are attached to the inner TabControl, so the event reports that
                // control's index changes, with the TabControl as sender.
                this._TabControlCore.SelectedIndexChanged += value;
            }
            remove
            {
                this._TabControlCore.SelectedIndexChanged -= value;
            }
        }

        #endregion

        #region --- pro/Protected ---

        /// <summary>
        /// 获取单标签面板。
        /// </summary>
        protected virtual BSingleTabPanel SingleTabPanelCore
        {
            get
            {
                return this._SingleTabPanelCore;
            }
        }

        /// <summary>
        /// 获取标签面板。
        /// </summary>
        protected virtual TabControl TabControlCore
        {
            get
            {
                return this._TabControlCore;
            }
        }

        #endregion

        #region --- pro/Public ---
        
        /// <summary>
        /// 获取或者设置标签页的对齐方式。
        /// </summary>
        public TabAlignment TabAlignment
        {
            get
            {
                // Alignment applies only to the TabControl, so it has no visible effect while a
                // single control is shown.
                return this._TabControlCore.Alignment;
            }
            set
            {
                this._TabControlCore.Alignment = value;
            }
        }

        /// <summary>
        /// 获取标签页的数量。
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int TabCount
        {
            get
            {
                #region --- Body ---

                // Counts controls in both modes, whereas the TabControl's page count is zero in
                // single mode.
                return this.InnerListCore.Count;

                #endregion
            }
        }

        /// <summary>
        /// 获取标签页集合。
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual IEnumerable<Control> Tabs
        {
            get
            {
                #region --- Body ---

                // Yields lazily from the live list, so adding or removing tabs during enumeration
                // makes List throw InvalidOperationException.
                foreach (KeyValuePair<Control, TabPage> page in this.InnerListCore)
                {
                    yield return page.Key;
                }

                #endregion
            }
        }

        /// <summary>
        /// 获取存储内部数据的 <see cref="KeyValuePair{Control,TabPage}"/>。
        /// </summary>
        protected virtual List<KeyValuePair<Control, TabPage>> InnerListCore
        {
            get
            {
                #region --- Body ---

                // Created on first access through the setter.
                if (this._InnerListCore == null)
                {
                    this.InnerListCore = new List<KeyValuePair<Control, TabPage>>();
                }

                #endregion

                #region --- Return ---

                return this._InnerListCore;

                #endregion
            }
            set
            {
                this._InnerListCore = value;
            }
        }
        
        /// <summary>
        /// 获取关联的标签页集合。
        /// </summary>
        protected virtual TabControl.TabPageCollection OwnerTabPagesCore
        {
            get
            {
                #region --- Body ---

                if (this._OwnerTabPagesCore == null)
                {
                    // Caches the TabControl's own collection, so adds and removes here act
                    // directly on its pages.
                    this.OwnerTabPagesCore = this._TabControlCore.TabPages;
                }

                #endregion

                #region --- Return ---

                return this._OwnerTabPagesCore;

                #endregion
            }
            set
            {
                this._OwnerTabPagesCore = value;
            }
        }

        /// <summary>
        /// 获取或者设置已选择的标签页。
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Control SelectedTab
        {
            get
            {
                // Both selection properties delegate to the virtual Core methods, which subclasses
                // may override.
                return this.GetSelectedTabCore();
            }
            set
            {
                this.SetSelectedTabCore(value);
            }
        }

        /// <summary>
        /// 获取或者设置已选择的索引值。
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int SelectedIndex
        {
            get
            {
                return this.GetSelectedIndexCore();
            }
            set
            {
                this.SetSelectedIndexCore(value);
            }
        }

        #endregion
    }
}
