/*
 * Describes one entry of a layout tree: a group or a layout, with its name, group, description,
 * option bits, image, and the dialog and view controls it shows. Every constructor chains to the
 * one taking an image index, passing -1 when none is given, so that single body assigns all
 * fields. The overloads taking an Image set LayoutImage afterwards, because the chained body first
 * resets it to null. The sizes of the dialog and view are captured once at construction and
 * exposed read-only as defaults.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using static REX.Common.REXUI;

namespace REX.Common
{
    public class REXLayoutItem
    {
        public enum LayoutType
        {
            Group = 1,
            Layout = 2,
            /// <summary>
            /// Folder, Item and Results are aliases with the same numeric values as Group and
            /// Layout (1 and 2), so they compare equal to those members and cannot be told apart at
            /// run time.
            /// </summary>
            Folder = Group,
            Item = Layout,
            Results = Layout
        }
        public bool Visible;
        public string GroupName;
        public string Name;
        public string Description;
        /// <summary>
        /// Option bits are held as a long; the SetupOptions overloads cast their argument to long
        /// before chaining.
        /// </summary>
        public long Options;
        /// <summary>
        /// The chained constructor replaces this initializer value, storing -1 unless a caller
        /// passes an index explicitly.
        /// </summary>
        public int ImageIndex = 0;
        public Image LayoutImage = null;
        public LayoutType Type;
        public Control Dialog;
        public Control View;
        public int ActiveTabPage = 0;
        /// <summary>
        /// Each stays zero-sized when the matching control is null at construction.
        /// </summary>
        private Size DefaultDialogSizeVal;
        private Size DefaultViewSizeVal;

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description)
            : this(Type, Name, GroupName, Description, 0, null, null, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, long Options)
            : this(Type, Name, GroupName, Description, Options, null, null, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, SetupOptions Options)
            : this(Type, Name, GroupName, Description, (long)Options, null, null, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, long Options, Control Dialog)
            : this(Type, Name, GroupName, Description, Options, Dialog, null, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, SetupOptions Options, Control Dialog)
            : this(Type, Name, GroupName, Description, (long)Options, Dialog, null, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, long Options, Control Dialog, Control View)
            : this(Type, Name, GroupName, Description, Options, Dialog, View, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, SetupOptions Options, Control Dialog, Control View)
            : this(Type, Name, GroupName, Description, (long)Options, Dialog, View, -1) { }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, long Options, Control Dialog, Control View, Image LayoutImage)
            : this(Type, Name, GroupName, Description, Options, Dialog, View, -1) { this.LayoutImage = LayoutImage; }

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, SetupOptions Options, Control Dialog, Control View, Image LayoutImage)
            : this(Type, Name, GroupName, Description, (long)Options, Dialog, View, -1) { this.LayoutImage = LayoutImage; }

        /// <summary>
        /// Created empty for each instance; the constructors never fill it.
        /// </summary>
        public List<string> DisableCommands = new List<string>();

        public REXLayoutItem(LayoutType Type, string Name, string GroupName, string Description, long Options, Control Dialog, Control View, int ImageIndex)
        {
            this.Name = Name;
            this.GroupName = GroupName;
            this.Description = Description;
            this.Options = Options;
            this.Dialog = Dialog;
            this.View = View;
            this.ImageIndex = ImageIndex;
            this.Type = Type;
            Visible = true;
            LayoutImage = null;
            // This is a snapshot taken at construction, so resizing the control later does not
            // change DefaultDialogSize.
            if (this.Dialog != null)
            {
                DefaultDialogSizeVal = this.Dialog.Size;
            }
            if (this.View != null)
            {
                DefaultViewSizeVal = this.View.Size;
            }
            ActiveTabPage = 0;
        }

        public Size DefaultDialogSize
        {
            get
            {
                return DefaultDialogSizeVal;
            }
        }

        public Size DefaultViewSize
        {
            get
            {
                return DefaultViewSizeVal;
            }
        }
    }
}
