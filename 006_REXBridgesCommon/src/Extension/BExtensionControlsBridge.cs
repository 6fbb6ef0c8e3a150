using System;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;

using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Resources.Dialogs;
using REX.Bridges.Common.Resources.Dialogs.Bridge;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Resources.Images;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Resources.Strings;
using BMessage = REX.Bridges.Common.Utilities.BMessage;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;


namespace REX.Bridges.Common.Extension
{
/// <summary>
/// Builds the REX layout tree of bridge element controls, merges a validation menu, creates the
/// helper forms (debug tester and more-parameters dialog) and tracks which element control is
/// selected. Initialize must run before the layout, menu or selection members are used, because it
/// fills the control fields that all of them read.
/// </summary>
public class BExtensionControlsBridge : BExtensionObject, IShowMoreParametersFormProvider
{
    public BExtensionControlsBridge(BExtension extension) 
        : base(extension)
        {          
			
		}  
	#region Members defenition
	    /// <summary>
	    /// Width of the element-control splitter; starts at 250, and changes go through
	    /// ElementControlSplitterDistance so that listeners are notified.
	    /// </summary>
	    private int mElementControlSplitterDistance = 250;
    #endregion
    
	
	    static BExtensionControlsBridge()
    { 
    }
	

	

	

	#region Methods supported
        /// <summary>
        /// Call once per extension: it resets the layout options, builds every element control
        /// through the New*Control factories, adds each non-null control under its folder, then
        /// merges the menu and sizes the main form. Subclasses change the result by overriding the
        /// factories, the visibility checks, BaseAdds or the *ControlsInitialized hooks rather than
        /// this method.
        /// </summary>
        public virtual void Initialize()
        {
			
        	// Extension Layout options
        	Extension.Layout.ConstOptions = 1L;
        	Extension.Layout.ConstOptions |= 2L;
        	Extension.Layout.ConstOptions |= 64L;
        	Extension.Layout.ConstOptions |= 8192L;
        	Extension.Layout.ConstOptions |= 4096L;
        
        	// REX Settings
        	Extension.UI.HideCommand("toolStripSeparator7");
        	Extension.UI.HideCommand("MenuItemPrint");
        	Extension.UI.HideCommand("MenuItemCalculations");
        	
			// Controls Construct
			m_BridgeLayoutControl		 		= NewBridgeLayoutControl() as Control;

			m_DecksControl						= NewDecksControl() as Control;					
			m_RoadwaysControl					= NewRoadwaysControl() as Control;					
			m_BarriersControl					= NewBarriersControl() as Control;					
			m_GirdersControl					= NewGirdersControl() as Control;					
			m_AbutmentsControl					= NewAbutmentsControl() as Control;					
			m_PiersControl						= NewPiersControl() as Control;			
			m_BearingsControl					= NewBearingsControl() as Control;

			// The base NewGirdersControl and NewGirderTypeControl return null, so the Girders and
			// GirderType items only appear when a subclass overrides them.
			m_GirderTypeControl					= NewGirderTypeControl() as Control;
						
        	// Data Layout item
        	if (IsDataLayoutItemVisible())
        	{
	        	Extension.Layout.AddLayout(
					new REXLayoutItem(REXLayoutItem.LayoutType.Folder, "Data", "Data", GetLayoutItemText("Data")));
				// The bridge layout item is gated by BaseAdds with the folder key "Data", while
				// every other item passes its own item key.
				if (m_BridgeLayoutControl != null && BaseAdds("Data"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "BridgeLayout", "Data", GetLayoutItemText("BridgeLayout"), 0L, 
						m_BridgeLayoutControl, null, 
						GetLayoutItemImage("BridgeLayout") ));	
				} 
			}

			// Each *ControlsInitialized hook runs whether or not its folder was shown, so an
			// override must handle null controls.
			DataControlsInitialized();
							
			// Superstructure							
			if (IsSuperstructureLayoutItemVisible())
			{
				// The folder is added before its items because each item names "Superstructure" as
				// its parent.
				Extension.Layout.AddLayout(
					new REXLayoutItem(REXLayoutItem.LayoutType.Folder, "Superstructure", "Superstructure", GetLayoutItemText("Superstructure")));				
			
				if (m_DecksControl != null && BaseAdds("Decks"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Decks", "Superstructure", GetLayoutItemText("Decks"), 0L, 
						m_DecksControl, null, 
						GetLayoutItemImage("Decks") ));	
				}
				if (m_RoadwaysControl != null && BaseAdds("Roadways"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Roadways", "Superstructure", GetLayoutItemText("Roadways"), 0L, 
						m_RoadwaysControl, null,
						GetLayoutItemImage("Roadways") ));					
				}
				if (m_BarriersControl != null && BaseAdds("Barriers"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Barriers", "Superstructure", GetLayoutItemText("Barriers"), 0L, 
						m_BarriersControl, null, 
						GetLayoutItemImage("Barriers") ));					
				}
				if (m_GirdersControl != null && BaseAdds("Girders"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Girders", "Superstructure", GetLayoutItemText("Girders"), 0L, 
						m_GirdersControl, null, 
						GetLayoutItemImage("Girders") ));	
				}
				
				if (m_GirderTypeControl != null && BaseAdds("GirderType"))
				{
				    Extension.Layout.AddLayout(
				        new REXLayoutItem(REXLayoutItem.LayoutType.Item, "GirderType", "Superstructure", GetLayoutItemText("GirderType"), 0L, 
						m_GirderTypeControl, null,
						GetLayoutItemImage("GirderType") ));			
				}
			}
			
			// Runs after every superstructure item has been added, so an override can adjust those
			// layout entries.
			SuperstructureControlsInitialized();
						
			// Substructure	
			if (IsSubstructureLayoutItemVisible())
			{
				// Shown when at least one of bearings, abutments or piers exists; each item is
				// then added only if its own control is non-null.
				Extension.Layout.AddLayout(
					new REXLayoutItem(REXLayoutItem.LayoutType.Folder, "Substructure", "Substructure", GetLayoutItemText("Substructure")));
								
				if (m_AbutmentsControl != null && BaseAdds("Abutments"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Abutments", "Substructure", GetLayoutItemText("Abutments"), 0L, 
						m_AbutmentsControl, null, 
						GetLayoutItemImage("Abutments") ));	
				}			
				if (m_PiersControl != null && BaseAdds("Piers"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Piers", "Substructure", GetLayoutItemText("Piers"), 0L, 
						m_PiersControl, null, 
						GetLayoutItemImage("Piers") ));	
				}
				if (m_BearingsControl != null && BaseAdds("Bearings"))
				{
					Extension.Layout.AddLayout(
						new REXLayoutItem(REXLayoutItem.LayoutType.Item, "Bearings", "Substructure", GetLayoutItemText("Bearings"), 0L, 
						m_BearingsControl, null, 
						GetLayoutItemImage("Bearings") ));	
				}
			}
						
			SubstructureControlsInitialized();
			
			// Reading MenuStrip builds the strip on first access through NewMenuStrip, so a
			// subclass's override is used here.
			if (MenuStrip != null)
			{
				Extension.MenuStripMerge(MenuStrip);
			} 						
              			
			Form form = Extension.GetForm();
			// In debug mode the form covers the working area of the screen that holds the host's
			// main window; otherwise it gets the fixed default size.
			if (Extension.Debug)
			{
				IWin32Window mainWindow = REXLibrary.GetMainWindowForParent(Extension.ThisContext);
				Screen screen = Screen.FromHandle(mainWindow.Handle);
				form.StartPosition = FormStartPosition.Manual;
				form.Bounds = screen.WorkingArea;
			}
			else
			{
				form.Size = BDefaultValue.Extension.Common.BExtensionControlsBridge.MainFormSize;
			}
			// The handler is attached here, so road-station validation and splitter placement run
			// when the form first loads, after the layout above exists.
			form.Load += OnMainFormLoad;
        }	
        
        /// <summary>
        /// Runs when the main form loads: it reports road-station problems, lets the user rescale
        /// the bridge, and then places the vertical splitter.
        /// </summary>
        protected virtual void OnMainFormLoad(object sender, EventArgs e)
        {
        	Extension.Errors.Clear();
        	// When validation fails, each element message is listed as an Error, the list is shown
        	// and then emptied, and only then is the user asked whether to rescale the bridge to
        	// the changed road.
        	if (!Extension.Bridge.ValidateRoadStations())
        	{
        		foreach (BElementMessage message in Extension.Bridge.ElementMessages.Messages)
        		{
        			Extension.Errors.Add(message.Text, message.Element.Name + ": " + message.Message, null, REXErrorLevel.Error);	
        		}
    			Extension.Errors.Show();
        		Extension.Errors.Clear();
        		if (BMessage.RoadHasChangedDoYouWantToAdjustBridgeProportionally())
        		{
        			Extension.Bridge.AdjustProportionally();
        		}
        	}
        	
			// Searches all nested child controls for the REX vertical split by name; if none is
			// found, or the match is not a SplitContainer, the splitter is left where it is.
			Control[] controls = ((Control)Extension.GetControl()).Controls.Find(REXUI.NameVSplit, true);
        	if (controls != null && controls.Length > 0)
        	{
        		SplitContainer vSplit = controls[0] as SplitContainer;
        		if (vSplit != null)
        		{
					// WinForms throws ArgumentOutOfRangeException when the distance falls outside
					// the container's allowed range, so VSplitDistance must fit the form's width.
					vSplit.SplitterDistance = VSplitDistance;
				}
			} 
        }
        
        #region Layout regions
        
        protected virtual void DataControlsInitialized()
        {
        }
        
        protected virtual void SuperstructureControlsInitialized()
        {          
        }
        
        protected virtual void SubstructureControlsInitialized()
        {
        }
        

        /// <summary>
        /// The Data folder appears only when the bridge layout control was created.
        /// </summary>
        protected virtual bool IsDataLayoutItemVisible()
        {
            return BridgeLayoutControl != null;
        }
        
        protected virtual bool IsSubstructureLayoutItemVisible()
        {
            return BearingsControl != null || AbutmentsControl != null || PiersControl != null;
        }
        
        protected virtual bool IsSuperstructureLayoutItemVisible()
        {
            // True when at least one superstructure control exists; with the base factories,
            // Girders and GirderType stay null.
            return DecksControl != null || RoadwaysControl != null || BarriersControl != null || GirdersControl != null || GirderTypeControl != null;
        }
        #endregion

        #region New methods - element controls
        /// <summary>
        /// Returns null when the resource is missing or is not an Image, and the layout item is
        /// then added without a picture.
        /// </summary>
        protected virtual Image GetLayoutItemImage(string layoutItemName)
        {
            Image image = LayoutItem.ResourceManager.GetObject(layoutItemName) as Image;
        		
            return image;
        }
        
        
        /// <summary>
        /// Returns null when the resource table has no string for the key.
        /// </summary>
        protected virtual string GetLayoutItemText(string layoutItemName)
        {        		
	       	string text = LayoutItem.ResourceManager.GetString(layoutItemName);
	        	
            return text;
        }
        
        protected virtual IBExtensionControl NewBridgeLayoutControl()
        {
			IBExtensionControl control = new BBridgeLayoutControl(Extension);
			
			return control;
		}
		

        protected virtual IBExtensionControl NewDecksControl()
        {
			IBExtensionControl control = new BMassDecksControl(Extension);
			
			return control;
		}
        
        protected virtual IBExtensionControl NewRoadwaysControl()
        {
			IBExtensionControl control = new BMassRoadwaysControl(Extension);
			
			return control;
		}
        
        protected virtual IBExtensionControl NewBarriersControl()
        {
			IBExtensionControl control = new BMassBarriersControl(Extension);
			
			return control;
		}
        
        protected virtual IBExtensionControl NewGirdersControl()
        {
			IBExtensionControl control = null;
			
			return control;
		}
		
        protected virtual IBExtensionControl NewGirderTypeControl()
        {
			IBExtensionControl control = null;
			return control;
		}
        
        protected virtual IBExtensionControl NewAbutmentsControl()
        {
			IBExtensionControl control = new BAbutmentsControl(Extension);
			
			return control;
		}
        
        protected virtual IBExtensionControl NewPiersControl()
        {
			IBExtensionControl control = new BPiersControl(Extension);
			
			return control;
		}
        
        protected virtual IBExtensionControl NewBearingsControl()
        {
			IBExtensionControl control = new BBearingsControl(Extension);
			
			return control;
		}
        
        #endregion
	    
        /// <summary>
        /// The Validations menu is inserted at index 2 of the host menu when the strips are merged;
        /// the Debug entry is added only when the extension settings exist and have Debug set.
        /// </summary>
        protected virtual MenuStrip NewMenuStrip()
         {
            MenuStrip menuStrip = new MenuStrip();
              
            ToolStripMenuItem menuItem = new ToolStripMenuItem();
            menuItem.Text = BElementControls.ValidationsMainMenuItem;
            menuItem.DropDownDirection = ToolStripDropDownDirection.Default;
            menuItem.Visible = true;
            menuItem.MergeAction = MergeAction.Insert;
        	menuItem.MergeIndex = 2;
        
			ToolStripMenuItem menuItem1 = new ToolStripMenuItem();
            menuItem1.Text = BElementControls.ValidateMenuItem;
            menuItem1.Click += OnValidateMenuItemClick;
            menuItem.DropDownItems.Add(menuItem1);
            
            if (Extension.ExtensionSettings != null && Extension.ExtensionSettings.Debug)
            {
				ToolStripMenuItem menuItem2 = new ToolStripMenuItem();
	            menuItem2.Text = BElementControls.DebugMenuItem;
	            menuItem2.Click += OnDebugMenuItemClick;
	            menuItem.DropDownItems.Add(menuItem2);
			}
            
            menuStrip.Items.Add(menuItem);
            
            return menuStrip;
        }
        
        /// <summary>
        /// Builds a fresh debug window that holds the bridge tester control and a Close button;
        /// layout is suspended while the children are added and resumed once, so the form lays
        /// itself out a single time.
        /// </summary>
        protected virtual BExtensionForm NewDebugExtensionForm()
        {
            var form = new Resources.Dialogs.Common.BCommonForm(Extension);
            
            BridgeTesterControl bridgeTester = new BridgeTesterControl(Extension);
            	
            BButton closeButton = new BButton();
            
            form.SuspendLayout();
			bridgeTester.SuspendLayout();
			
            
			// Closing a form opened with Show disposes it, so the DebugExtensionForm getter builds
			// a new one on the next request.
			closeButton.Click += delegate(object sender, EventArgs e)
			{
				form.Close();
			};
            closeButton.Name = "_CloseButton";
            closeButton.Text = BElementControls.CloseButton;
            		                        
            // bridgeTester
            //
            bridgeTester.BackColor = Color.Transparent;
            bridgeTester.Dock = DockStyle.Fill;
            bridgeTester.Name = "_BridgeTesterControl";
            

            // DebugExtensionForm
            //
            form.Bounds = OwnedFormBounds;
            // Bounds comes from OwnedFormBounds, and StartPosition is Manual so that WinForms
            // keeps that location instead of choosing its own.
            form.ContentsPanel.Controls.Add(bridgeTester);
            form.ButtonsFlowLayoutPanel.Controls.Add(closeButton);
            form.Name = "DebugExtensionForm";
            form.StartPosition = FormStartPosition.Manual;
            
            bridgeTester.ResumeLayout(false);
            form.ResumeLayout(false);
            form.PerformLayout();
            
            return form;
        }
                
        
        protected virtual void OnDebugMenuItemClick(object sender, EventArgs e)
        {
        	if (DebugExtensionForm != null)
        	{
	            // Modeless and owned by the main form, so it stays above the main form and closes
	            // with it.
	            DebugExtensionForm.Show(Extension.GetForm());
            }
        }
        
        protected virtual void OnValidateMenuItemClick(object sender, EventArgs e)
        {
			// The bridge is recalculated first so that validation and its messages reflect the
			// current input values.
			Extension.Bridge.CalculateBridge();
        	
        	// Failures are listed as Warnings and the method returns early; success replaces the
        	// list with a single Ok entry that uses the same text as name and description.
        	if(!Extension.Bridge.ValidateBridge())
        	{
	    		Extension.Errors.Clear();
	    		foreach (BElementMessage message in Extension.Bridge.ElementMessages.Messages)
        		{
        			Extension.Errors.Add(message.Text, message.Element.Name + ": " + message.Message, null, REXErrorLevel.Warning);	
        		}
    			Extension.Errors.Show();
    			return;
    		}
    		Extension.Errors.Clear();
    		string OK = BElementControls.AllParametersOK;
		    Extension.Errors.Add(OK, OK, null, REXErrorLevel.Ok);
    		Extension.Errors.Show();
        }
        
        protected virtual void OnValidateRevitMenuItemClick(object sender, EventArgs e)
        {
			// Requires Extension.Factory to be a BFactoryRevit; the Revit check runs against the
			// recalculated Extension.Data.Bridge.
			Extension.Data.Bridge.CalculateBridge();
        	
        	if (!(Extension.Factory as Revit.BFactoryRevit).ValidateRevitParameters(Extension.Data.Bridge))
        	{
	    		Extension.Errors.Clear();
	    		foreach (BElementMessage message in Extension.Data.Bridge.ElementMessages.Messages)
        		{
        			Extension.Errors.Add(message.Text, message.Element.Name + ": " + message.Message, null, REXErrorLevel.Warning);	
        		}
    			Extension.Errors.Show();
    			return;
    		}
    		Extension.Errors.Clear();
    		string OK = BElementControls.AllParametersOK;
		    Extension.Errors.Add(OK, OK, null, REXErrorLevel.Ok);
    		Extension.Errors.Show();
        }

	    /// <summary>
	    /// Does nothing when no element control is selected; otherwise it recalculates the bridge
	    /// and checks only the selected element's Revit parameters.
	    /// </summary>
	    protected virtual void OnValidateSelectedElementRevitMenuItemClick(object sender, EventArgs e)
        {
	        if (SelectedElement != null)
	        {
				Extension.Data.Bridge.CalculateBridge();
        	
	        	if (!SelectedElement.Revit.Validate(Extension.Bridge.ElementMessages))
	        	{
		    		Extension.Errors.Clear();
		    		foreach (BElementMessage message in Extension.Data.Bridge.ElementMessages.Messages)
	        		{
	        			Extension.Errors.Add(message.Text, message.Element.Name + ": " + message.Message, null, REXErrorLevel.Warning);	
	        		}
	    			Extension.Errors.Show();
	    			return;
	    		}
	    		Extension.Errors.Clear();
	    		string OK = BElementControls.AllParametersOK;
			    Extension.Errors.Add(OK, OK, null, REXErrorLevel.Ok);
	    		Extension.Errors.Show();
	        }
        }
        
        #region Management

        protected virtual void OnElementControlSplitterDistance()
        {
            // The handler is copied to a local so the null check and the call use the same
            // delegate, even if a subscriber detaches in between.
            EventHandler eventHandler = ElementControlSplitterDistanceChanged;
            if (eventHandler != null)
            {
                eventHandler(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Override this to return false for a key and stop the base class from adding that layout
        /// item, for example so a subclass can add its own.
        /// </summary>
        protected virtual bool BaseAdds(string layoutItemName) 
        {
            return true;
        }
        #endregion
        #endregion
    

		#region Properties handlers
		
	    public virtual event EventHandler ElementControlSplitterDistanceChanged;
        
	    /// <summary>
	    /// The control fields are set only by Initialize and exposed read-only; null means the item
	    /// is absent from the layout.
	    /// </summary>
	    private Control m_BridgeLayoutControl;      
        
        private Control m_DecksControl;        
        
        private Control m_RoadwaysControl;               
        
        private Control m_BarriersControl;        
        
        private Control m_GirdersControl;
        
        private Control m_GirderTypeControl;
                
        private Control m_AbutmentsControl;

        private Control m_PiersControl;
        
        private Control m_BearingsControl;
        
        public Control BridgeLayoutControl
        {
            get
            {
                return m_BridgeLayoutControl;
            }
        }
        
        public Control DecksControl
        {
            get
            {
                return m_DecksControl;
            }
        }
        
        public Control RoadwaysControl
        {
            get
            {
                return m_RoadwaysControl;
            }
        }

        public Control BarriersControl
        {
            get
            {
             	return m_BarriersControl;   
            }

        }
        
        public Control GirdersControl
        {
            get
            {
                return m_GirdersControl;
            }
        }
                
        public Control GirderTypeControl
        {
            get
            {
                return m_GirderTypeControl;
            }
        } 
        
        public Control AbutmentsControl
        {
            get
            {
                return m_AbutmentsControl;
            }
        }
        
        public Control PiersControl
        {
            get
            {
                return m_PiersControl;
            }
        }
        
        public Control BearingsControl
        {
            get
            {
                return m_BearingsControl;
            }
        }
		
        private MenuStrip mMenuStrip;
        public MenuStrip MenuStrip
        {
            get
            {
                // Built lazily, so the first read, normally inside Initialize, decides the Debug
                // entry from the settings at that moment.
                if (mMenuStrip == null)
                {
                    mMenuStrip = NewMenuStrip();
                }
                return mMenuStrip;
            }
        }

       
		
		public virtual int ElementControlSplitterDistance
		{
		    get
		    {
		        return mElementControlSplitterDistance;
		    }
		    set
		    {
		        // Setting the same value again raises no event.
		        if (mElementControlSplitterDistance != value)
		        {
		            mElementControlSplitterDistance = value;
		            OnElementControlSplitterDistance();
		        }
		    }
		}
        
        private BExtensionForm mDebugExtensionForm;
        public virtual BExtensionForm DebugExtensionForm
        {
            get
            {
            	// Rebuilt when it has never been made or when closing disposed it.
            	if (mDebugExtensionForm == null || mDebugExtensionForm.IsDisposed)
                {
                    mDebugExtensionForm = NewDebugExtensionForm();   
				} 
                return mDebugExtensionForm;
            }
        }

        /// <summary>
        /// Points the dialog at the element, shows it modally over the main form and returns true
        /// only when the user confirms with OK.
        /// </summary>
        public bool ShowMoreParametersForm(BElement element)
        {
        	MoreParametersForm.Element = element;
            DialogResult result = MoreParametersForm.ShowDialog(Extension.GetForm());
            return result == DialogResult.OK;
        }

        private BMoreParametersForm mMoreParametersForm;

        protected virtual BMoreParametersForm MoreParametersForm
        {
            get
            {
                // A form shown with ShowDialog is not disposed on Close, so one instance is reused
                // across calls; a new one is made only if it has been disposed.
                if (mMoreParametersForm == null || mMoreParametersForm.IsDisposed)
                {
                    mMoreParametersForm = new BMoreParametersForm(Extension);
                    mMoreParametersForm.Icon = Extension.GetIcon();
                    mMoreParametersForm.StartPosition = FormStartPosition.Manual;
                    mMoreParametersForm.ShowIcon = true;
                    mMoreParametersForm.ShowInTaskbar = true;
                    mMoreParametersForm.Bounds = OwnedFormBounds;
                }
                return mMoreParametersForm;
            }
        }  
        
        private BExtensionForm mExtensionForm;
        
        public virtual BExtensionForm ExtensionForm
        {
            get
            {
                // Cached after the first non-null result; if GetForm does not return a
                // BExtensionForm, the field stays null and the lookup is retried on every read.
                if (mExtensionForm == null)
                {
                	mExtensionForm = Extension.GetForm() as BExtensionForm;
            	} 
                return mExtensionForm;
            }
        }

        /// <summary>
        /// Insets the main form by 10 pixels on each side; for a form at (100, 50) sized 1200×800,
        /// this gives (110, 60) sized 1180×780.
        /// </summary>
        public virtual Rectangle OwnedFormBounds
        {
            get
            {
                Point location = Point.Add(ExtensionForm.Location, new Size(10, 10));
                Size size = Size.Subtract(ExtensionForm.Size, new Size(20, 20));
                Rectangle rectangle = new Rectangle(location, size);
                return rectangle;
            }
        }

	    #region SelectedElementControl
        /// <summary>
        /// Takes the selection from the given elements control only when BEx.Contains reports it as
        /// part of the current layout item; otherwise the selection is cleared to null.
        /// </summary>
        public virtual void SetSelected(IBElementsControl elementsControl)
        {
        	IBElementControl elementControl = null;
        	REXLayoutItem layoutItem = Extension.Layout.Current;
	        if (BEx.Contains(layoutItem, elementsControl)) 
	        {
	            elementControl = elementsControl.SelectedElementControl;
	        }
	        SelectedElementControlCore = elementControl;
        }    
        
        /// <summary>
        /// Clears the selection when BEx.Find returns no elements control for the layout item.
        /// </summary>
        public virtual void SetSelected(REXLayoutItem layoutItem)
        {
        	IBElementControl elementControl = null;
        	IBElementsControl elementsControl = BEx.Find<IBElementsControl>(layoutItem);
	        if (elementsControl != null) 
	        {
	            elementControl = elementsControl.SelectedElementControl;
	        }
	        SelectedElementControlCore = elementControl;
        }    

        private IBElementControl mSelectedElementControl;
        protected virtual IBElementControl SelectedElementControlCore
        {
            get
            {
                return mSelectedElementControl;
            }
            set
            {
            	if (mSelectedElementControl != value)
            	{
	                mSelectedElementControl = value;	
            	}             	
            }
        }
        
		public virtual IBElementControl SelectedElementControl
		{
		    get
		    {
		        return SelectedElementControlCore;
		    }
		}
		
		/// <summary>
		/// Null when no element control is selected.
		/// </summary>
		public virtual BElement SelectedElement
		{
		    get
		    {
		        BElement element = null;
		        if (SelectedElementControl != null)
		        {
		            element = SelectedElementControl.Element;
		        }
		        return element;
		    }
		}
		#endregion

		#region VSplitDistance
		/// <summary>
		/// Default width of the vertical splitter; OnMainFormLoad applies it once, so setting it
		/// after the form has loaded does not move the splitter.
		/// </summary>
		private int mVSplitDistance = 140;
		public virtual int VSplitDistance
		{
		    get
		    {
		        return mVSplitDistance;
		    }
		    set
		    {
		    	mVSplitDistance = value;
			}
		}
		#endregion
		#endregion		
}

    /// <summary>
    /// An immutable error record; the tag can be any object, and Control exposes it only when it is
    /// a WinForms Control.
    /// </summary>
    public struct BExtensionError
    {
        private readonly string mName; 
        private readonly string mDescription; 
        private readonly object mTag; 
        private readonly REXErrorLevel mErrorLevel; 

        public BExtensionError(string name, string description, REXErrorLevel errorLevel, object tag)
        {
            mName = name;
            mDescription = description;
            mTag = tag;
            mErrorLevel = errorLevel;
        }  
        
        public BExtensionError(string name, string description, REXErrorLevel errorLevel) 
            : this(name, description, errorLevel, (object)null)
        {
        }    
        
        /// <summary>
        /// The (object) cast sends the call to the general constructor; without it, the call would
        /// bind to this same overload and recurse.
        /// </summary>
        public BExtensionError(string name, string description, REXErrorLevel errorLevel, Control control) 
            : this(name, description, errorLevel, (object)control)
        {
        }

        public Control Control
        {
            get
            {
                // Null when the tag is null or is some object other than a Control.
                return mTag as Control;
            }
        }

        public string Description
        {
            get
            {
                return mDescription;
            }
        }

        public REXErrorLevel ErrorLevel
        {
            get
            {
                return mErrorLevel;
            }
        }

        public string Name
        {
            get
            {
                return mName;
            }
        }

        public object Tag
        {
            get
            {
                return mTag;
            }
        }
    }
}
