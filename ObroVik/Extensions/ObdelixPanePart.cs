/*
 * Builds and lays out a tree of rectangular parts inside an ObdelixContainerPane. Each part keeps
 * its children in fParts, and a part with no children is a leaf sized by
 * fDefaultWidth/fDefaultHeight. The constructor runs Initialize and then CreateParts. Assigning
 * Bounds rebuilds the children and runs UpdateBounds, which assigns each child's Bounds, so layout
 * recurses down the tree. "Width" is measured along the pane's main axis, so under plVertical it
 * is the rectangle's vertical extent. Hit testing, state changes and painting walk the same tree,
 * and state changes call Owner.CanvasChanged. The gallery subclasses show a window of
 * Owner.PaneItems that moves with Owner.StartIndex.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Reflection;

namespace ObroVik.Extensions
{
	/// <summary>
	/// The base class for OBDELIXTaskPaneButton, OBDELIXTaskPaneDots, OBDELIXTaskPaneIcon, OBDELIXTaskPaneGallery, OBDELIXTaskPaneGalleryItems, OBDELIXTaskPaneGalleryItem,
	/// OBDELIXTaskPaneGalleryItemIcon, OBDELIXTaskPaneGalleryItemCaption, OBDELIXTaskPaneGalleryBackNextButton, OBDELIXTaskPaneIconPlace
	/// </summary>
	internal class ObdelixPanePart
	{
		/// <summary>
		/// Absolute rectangle in the owner's coordinates, written by the Bounds setter, by
		/// Initialize and by the single-child alignment in UpdateBounds.
		/// </summary>
		internal Rectangle fBounds = new Rectangle();
		protected int fDefaultHeight = 0;
		protected int	fDefaultWidth = 0;
		/// <summary>
		/// Child parts, created in the constructor; an empty list makes this part a leaf whose size
		/// comes from fDefaultWidth/fDefaultHeight.
		/// </summary>
		protected ArrayList fParts = null;

		private ObdelixContainerPane fOwner = null;
		protected ObdelixPanePart fParent = null;

		/// <summary>
		/// Visual state shown by Paint; it is changed through the State setter, except in
		/// Initialize and CurrentItemIndex, which write it directly.
		/// </summary>
		protected ObdelixTaskPaneButtonState fState = ObdelixTaskPaneButtonState.isUp;
		/// <summary>
		/// State copied into fState by ObdelixPanePartGalleryItem.CurrentItemIndex when the item's
		/// index is the owner's active one.
		/// </summary>
		protected ObdelixTaskPaneButtonState fFixedState = ObdelixTaskPaneButtonState.isUp;

		/// <summary>
		/// Layout priority; when the children do not fit, UpdateBounds removes the child with the
		/// lowest value first.
		/// </summary>
		private int fPriority = 0;
		/// <summary>
		/// Floating leaves have no fixed main-axis size and share the space left over by
		/// non-floating siblings.
		/// </summary>
		protected bool fFloating = false;
		/// <summary>
		/// Padding at both ends of the main axis: fBoundsOffsetWidth applies under plHorizontal,
		/// fBoundsOffsetHeight under plVertical; fIntervalOffset is the gap between adjacent
		/// children.
		/// </summary>
		protected int fBoundsOffsetWidth = 0;
		protected int fBoundsOffsetHeight = 0;
		protected int fIntervalOffset = 0;
		protected bool fEnableDrag = true;
		internal bool EnableDrag 
		{
			get { return fEnableDrag; }
		}

		/// <summary>
		/// Position of this part in its parent's list, or -1 when there is no parent; gallery items
		/// override it to return their item index.
		/// </summary>
		public virtual int IndexOf()
		{
			int result = -1;

			if(fParent != null)
			{
				result = fParent.fParts.IndexOf(this);
			}

			return result;
		}

		protected virtual bool Disabled()
		{
			return false;
		}

		/// <summary>
		/// Cross-axis size: the largest DefaultHeight among non-null children, or fDefaultHeight
		/// for a leaf.
		/// </summary>
		protected virtual int DefaultHeight
		{
			get
			{
				int result = 0;
			
				int h = 0;

				if(fParts.Count > 0)
				{
					foreach(ObdelixPanePart part in fParts)
					{
						if(part != null)
						{
							h = part.DefaultHeight;
							if(h > result)
							{
								result = h;
							}
						}
					}
				}
				else
				{
					result = fDefaultHeight;
				}

				return result;
			}
		}

		/// <summary>
		/// Created lazily over fParts on first access to Parts; Dispose disposes it and sets it to
		/// null.
		/// </summary>
		private OBDELIXPanePartsCollection partsCollection = null;
		public OBDELIXPanePartsCollection Parts 
		{
			get 
			{ 
				if(partsCollection == null)
				{
					partsCollection = new OBDELIXPanePartsCollection(fParts);
				}
				return partsCollection;
			}
		}

		/// <summary>
		/// Main-axis size needed at default sizes: sum of the children plus padding on both ends
		/// plus one gap between each pair. Example: horizontal, children 20, 30 and 6, padding 4,
		/// gap 1 gives 8 + 56 + 2 = 66.
		/// </summary>
		public virtual int DefaultWidth 
		{
			get
			{
				int result = 0;

				if(fParts.Count > 0)
				{
					foreach(ObdelixPanePart part in fParts)
					{
						if(part != null)
						{
							result += part.DefaultWidth;																					
						}
					}

					if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
					{
						result = fBoundsOffsetHeight * 2 + result + fIntervalOffset*(fParts.Count - 1);
					}
					else
					{
						result = fBoundsOffsetWidth * 2 + result + fIntervalOffset*(fParts.Count - 1);
					}
				}
				else
				{
					result = fDefaultWidth;
				}

				return result;
			}
		}

		/// <summary>
		/// Same formula as DefaultWidth, but summed from each child's RequiredWidth; the caption
		/// part overrides it with its text width.
		/// </summary>
		public virtual int RequiredWidth
		{
			get
			{
				int result = 0;

				if(fParts.Count > 0)
				{
					foreach(ObdelixPanePart part in fParts)
					{
						if(part != null)
						{
							result += part.RequiredWidth;																					
						}
					}

					if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
					{
						result = fBoundsOffsetHeight * 2 + result + fIntervalOffset*(fParts.Count - 1);
					}
					else
					{
						result = fBoundsOffsetWidth * 2 + result + fIntervalOffset*(fParts.Count - 1);
					}
				}
				else
				{
					result = fDefaultWidth;
				}

				return result;
			}
		}

		internal ObdelixContainerPane Owner 
		{
			get { return fOwner; }		
		}

		internal Rectangle Bounds 
		{
			get { return fBounds; }
			// The children are rebuilt from scratch before layout, so parts removed by an earlier
			// UpdateBounds come back and are trimmed again for the new size.
			set 
			{
				fBounds = value;
				DeleteParts();
				CreateParts();
				UpdateBounds();		
			}
		}

		/// <summary>
		/// Depth-first hit test that returns the first leaf containing the point; a part with
		/// children never returns itself, even when the point lies in its padding.
		/// </summary>
		internal virtual ObdelixPanePart FindPart(Point ACursorPos)
		{
			ObdelixPanePart result = null;

			if(fParts.Count > 0)
			{
				foreach(ObdelixPanePart part in fParts)
				{
					result = part.FindPart(ACursorPos);
					if(result != null)
					{
						break;
					}
				}
			}
			else
			{
				if(fBounds.Contains(ACursorPos))
				{
					result = this;
				}
			}

			return result;
		}

		/// <summary>
		/// Returns true when the point lies in any leaf of this subtree. That leaf gets AState (or
		/// isDisabled), and each child that was missed is reset to isUp or isDisabled.
		/// BeginUpdate/EndUpdate bracket all the changes, and finally makes sure EndUpdate runs
		/// even if a child throws.
		/// </summary>
		internal bool UpdateState(Point ACursorPos, ObdelixTaskPaneButtonState AState)
		{
			bool result = false;

			Owner.BeginUpdate();
			try
			{
				if(fParts.Count > 0)
				{
					foreach(ObdelixPanePart part in fParts)
					{
						if(part.UpdateState(ACursorPos, AState))
						{
							result = true;
						}
						else
						{
							if(part.Disabled())
							{
								part.State = ObdelixTaskPaneButtonState.isDisabled;
							}
							else
							{
								part.State = ObdelixTaskPaneButtonState.isUp;
							}
						}
					}
				}
				else
				{
					result = fBounds.Contains(ACursorPos);
					if(result)
					{
						if(Disabled())
						{
							State = ObdelixTaskPaneButtonState.isDisabled;
						}
						else
						{
							State = AState;
						}
					}
				}
			}
			finally
			{
				Owner.EndUpdate();
			}
			return result;
		}

		internal void ResetState(ObdelixTaskPaneButtonState AState, ObdelixPanePart current)
		{
            ResetState(AState, current, false);
		}

		/// <summary>
		/// Sets every direct child except current to AState; with detail true it recurses into
		/// those children, so current and its whole subtree are left untouched.
		/// </summary>
		internal void ResetState(ObdelixTaskPaneButtonState AState, ObdelixPanePart current, bool detail)
		{
			foreach (ObdelixPanePart part in fParts)
			{
				if (part != current)
				{
					part.State = AState;
					if(detail)
					{
						part.ResetState(AState, current, detail);
					}
				}
			}
		}

		/// <summary>
		/// Gives the main-axis size (sum of children plus padding and gaps, as in DefaultWidth) and
		/// the cross-axis size (largest child), or the defaults for a leaf.
		/// </summary>
		protected void GetDefaultSize(out int width, out int height)
		{
			width = 0;
			height = 0;
			int pw, ph;

			if(fParts.Count > 0)
			{
				foreach (ObdelixPanePart part in fParts)
				{
					if(part != null)
					{
						part.GetDefaultSize(out pw, out ph);
						width += pw;
						if(ph > height)
						{
							height = ph;
						}
					}
				}

				if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
				{
					width += fBoundsOffsetHeight * 2 + fIntervalOffset*(fParts.Count - 1);
				}
				else
				{
					width += fBoundsOffsetWidth * 2 + fIntervalOffset*(fParts.Count - 1);
				}
			}
			else
			{
				width = fDefaultWidth;
				height = fDefaultHeight;
			}	
		}

		/// <summary>
		/// Like GetDefaultSize but built from each child's required size; the caption override
		/// makes text width count here.
		/// </summary>
		internal virtual void GetRequiredSize(out int width, out int height)
		{
			width = 0;
			height = 0;
			int pw, ph;

			if(fParts.Count > 0)
			{
				foreach (ObdelixPanePart part in fParts)
				{
					part.GetRequiredSize(out pw, out ph);
					width += pw;
					if(ph > height)
					{
						height = ph;
					}
				}

				if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
				{
					width = width + fBoundsOffsetHeight * 2 + fIntervalOffset*(fParts.Count - 1);
				}
				else
				{
					width = width + fBoundsOffsetWidth * 2 + fIntervalOffset*(fParts.Count - 1);
				}
			}
			else
			{
				width = fDefaultWidth;
				height = fDefaultHeight;
			}	
		}

		/// <summary>
		/// Runs from the base constructor, so each override calls base first and then adjusts
		/// values before CreateParts uses them. Under the tpsXP preset the default height is fixed
		/// at 20 instead of Owner.TaskButtonHeight.
		/// </summary>
		internal virtual void Initialize()
		{
			fBounds = new Rectangle(0,0,0,0);
			fDefaultWidth = Owner.TaskButtonWidth;
			fDefaultHeight = Owner.TaskButtonHeight;
            if (Owner.Preset == ObdelixTaskPanePreset.tpsXP) fDefaultHeight = 20;
			fBoundsOffsetWidth = Owner.TaskButtonOffset;
			fBoundsOffsetHeight = 0;
			fIntervalOffset = 1;
			fFloating = false;
            fState = ObdelixTaskPaneButtonState.isUp;
            // Disabled is virtual, so a subclass such as ObdelixPanePartIcon can start out
            // disabled; later State assignments to a disabled part are ignored.
            if (this.Disabled()) fState = ObdelixTaskPaneButtonState.isDisabled;
		}

		protected virtual void CreateParts() {}

		/// <summary>
		/// Disposes each child, which recursively disposes its own children, then empties the list
		/// while keeping the list object for CreateParts to refill.
		/// </summary>
		protected virtual void DeleteParts() 
		{ 
			if(fParts != null)
			{
				foreach(ObdelixPanePart part in fParts)
				{
					if(part != null)
                    {
                        part.Dispose();
                    }
				}
				fParts.Clear();
			}
		}

		/// <summary>
		/// Lets a part ask UpdateBounds to drop it and lay out its siblings again.
		/// </summary>
		protected virtual bool NeedRemove()
		{
			return false;
		}

		/// <summary>
		/// Default layout for a row of children. NotReady repeats the whole pass whenever a child
		/// reports NeedRemove, so the remaining children are spread over the freed space.
		/// </summary>
		protected virtual void UpdateBounds() 
		{ 
			bool NotReady = true;
			ObdelixPanePart FJunk = null;

			while(NotReady)
			{
				NotReady = false;
				int DW = 0;
				int FC = 0;
				int OW = 0;

				ObdelixPanePart FPart;
				int PW, SW;
				int ALSize, AFSize;
				int PPX, PPY;
				bool FFloating;
				Rectangle PBounds;

				// ------------------------------------------------------------------
                do
				{
					FPart = null;
					FC = 0;
					OW = 0;
					foreach(object FObj in fParts)
					{
						ObdelixPanePart fp = (ObdelixPanePart)FObj;
						if(FPart == null) FPart = fp;
						else
						{
							if(fp.Priority < FPart.Priority) FPart = fp;
						}
						if(fp.Floating) FC ++;
						else OW += fp.DefaultWidth;
					}
					DW = DefaultWidth;
					if((DW > Width) && (FPart != null))
					{
						fParts.Remove(FPart);
						if(FPart.Floating) FC --;
						FPart.Dispose();
						FPart = null;
					}
				}while((DW > Width) && (fParts.Count > 0));
				// ------------------------------------------------------------------

				if(fParts.Count <= 0) return;

				ALSize = 0;
				// ALSize is the main-axis space left for floating children after fixed widths,
				// padding and gaps. Example: Width 100, OW 40, padding 0, three children, gap 1
				// gives 100 - 40 - 0 - 2 = 58.
				if(Owner.PaneLayout == ObdelixPaneLayout.plVertical) ALSize = Width - OW - (fBoundsOffsetHeight * 2) - fIntervalOffset*(fParts.Count - 1);
				else ALSize = Width - OW - (fBoundsOffsetWidth * 2) - fIntervalOffset*(fParts.Count - 1);

				AFSize = ALSize;
				// Equal share per floating child. Each child but the last takes AFSize, and the
				// last takes whatever remains, so rounding loss lands on it. With 58 and three
				// floaters: 19, 19, then 20.
				if(FC > 0) AFSize = ALSize/FC;

				PPX = fBounds.Left + fBoundsOffsetWidth;
				PPY = fBounds.Top + fBoundsOffsetHeight;
				foreach(object FObj in fParts)
				{
					FPart = (ObdelixPanePart)FObj;

					// PW is the child's main-axis default size and SW its cross-axis size, which
					// is used to centre the child across the pane.
					FPart.GetDefaultSize(out PW, out SW);

					FFloating = FPart.Floating;
					PBounds = new Rectangle(0,0,0,0);
					switch(Owner.PaneLayout)
					{
						case ObdelixPaneLayout.plVertical:
							PBounds.X = PPX + (fBounds.Width - SW)/2;
							PBounds.Y = PPY;
							PBounds.Width = SW;
							if(FFloating)
							{
								if(FC == 1) PBounds.Height = ALSize;
								else
								{
									PBounds.Height = AFSize;
									ALSize -= AFSize;
									FC --;
								}
							}
							else PBounds.Height = PW;
							// The position only advances past parts with a non-zero size, so an
							// empty part does not leave an extra gap.
							if(PBounds.Height > 0) 
							{
								PPY = PBounds.Bottom + fIntervalOffset;
							}
							break;
                        case ObdelixPaneLayout.plHorizontal:
                            PBounds.X = PPX;
                            PBounds.Y = PPY + (fBounds.Height - SW) / 2;
                            PBounds.Height = SW;
							if(FFloating)
							{
								if(FC == 1) PBounds.Width = ALSize;
								else
								{
									PBounds.Width = AFSize;
									ALSize -= AFSize;
									FC --;
								}
							}
							else PBounds.Width = PW;
							if(PBounds.Width > 0) 
							{
								PPX = PBounds.Right + fIntervalOffset;
							}
							break;
					}
					// Parts that are empty or ask to be removed cannot be dropped inside the
					// foreach, so one is held in FJunk and removed after the loop. Only NeedRemove
					// forces another pass.
					if((PBounds.Width == 0) || (FPart.NeedRemove()))
					{
						if(FPart.NeedRemove()) NotReady = true;
						FJunk = FPart;
					}
					else
					{
						// A lone non-floating child under plHorizontal is right-aligned at the
						// same width. Example: Right 200, padding 4, width 16 gives X = 180 and
						// Width = 200 - 4 - 180 = 16.
						if((fParts.Count == 1) && (!FFloating))
						{
							if(Owner.PaneLayout == ObdelixPaneLayout.plHorizontal)
							{
								PBounds.X = fBounds.Right - PBounds.Width - fBoundsOffsetWidth;
								PBounds.Width = fBounds.Right - fBoundsOffsetWidth - PBounds.Left;
							}
						}
						// Assigning Bounds makes the child rebuild and lay out its own children.
						FPart.Bounds = PBounds;
					}
				}
				if(FJunk != null)
				{
					fParts.Remove(FJunk);
					FJunk.Dispose();
					FJunk = null;
				}
			}
		}

		internal virtual void UpdateRegion(Region ARegion, int X, int Y)
		{
			foreach(ObdelixPanePart part in fParts)
			{
				part.UpdateRegion(ARegion, X, Y);
			}			
		}
		
		/// <summary>
		/// Creates a child by reflection through the public (ObdelixContainerPane, ObdelixPanePart,
		/// int) constructor. If the type lacks one, ci is null and Invoke throws. The child's
		/// Initialize and CreateParts run inside Invoke, before it is appended.
		/// </summary>
		protected ObdelixPanePart AddPart(Type ClassPart, int Priority)
		{
			Type t = ClassPart;
			ConstructorInfo ci;
			ci = t.GetConstructor(new Type[]{typeof(ObdelixContainerPane), typeof(ObdelixPanePart), typeof(int)});
			ObdelixPanePart FPart = ci.Invoke(new object[]{Owner, this, Priority}) as ObdelixPanePart;
			
			fParts.Add(FPart);

			return FPart;
		}

        /// <summary>
        /// Appends an already constructed part; null is ignored.
        /// </summary>
        protected void AddPart(ObdelixPanePart part)
        {
            int id = this.Parts.Count;
            if (part != null)
            {
                fParts.Add(part);
            }
        }
		/// <summary>
		/// Paints children in list order, so later children draw over earlier ones where they
		/// overlap.
		/// </summary>
		internal virtual void Paint(Graphics dc)
		{
			foreach(ObdelixPanePart part in fParts)
			{
				part.Paint(dc);
			}
		}

		internal void DrawFrame(Graphics dc, Color cl)
		{
			Pen p = new Pen(cl);
			// One pixel is taken off the width and height because DrawRectangle also covers the
			// right and bottom edges, which keeps the frame inside fBounds.
			Rectangle rc = new Rectangle(fBounds.Left, fBounds.Top, fBounds.Width - 1, fBounds.Height - 1);
			dc.DrawRectangle(p, rc);
			p.Dispose();
		}
		internal virtual ObdelixTaskPaneButtonState State 
		{
			get 
			{ 
				return fState;
			}
			set
			{
				// Assignments are ignored after Dispose, when the value is unchanged, or while
				// Disabled() is true; an accepted change asks the owner to repaint.
				if(!Disposed && fState != value && !this.Disabled())
				{
					fState = value;
					Owner.CanvasChanged();
				}
			}
		}

		internal int Priority
		{
			get { return fPriority; }
		}
		/// <summary>
		/// A part with children counts as floating when any child floats, so a container holding a
		/// gallery shares leftover space; fFloating only matters for leaves.
		/// </summary>
		internal bool Floating
		{
			get 
			{ 
				bool result = fFloating;

				if(fParts.Count > 0)
				{
					result = false;
					foreach(ObdelixPanePart part in fParts)
					{
						if(part.Floating)
						{
							result = true;
							break;
						}
					}
				}

				return result;
			}
		}

		/// <summary>
		/// Main-axis length: rectangle height under plVertical, rectangle width under plHorizontal,
		/// and 0 for any other layout.
		/// </summary>
		internal int Width
		{
			get
			{
				int result = 0;

				switch(Owner.PaneLayout)
				{
					case ObdelixPaneLayout.plVertical:
						result = fBounds.Bottom - fBounds.Top;
						break;
                    case ObdelixPaneLayout.plHorizontal:
                        result = fBounds.Right - fBounds.Left;
                        break;
				}

				return result;
			}
		}

		/// <summary>
		/// Cross-axis length, the counterpart of Width.
		/// </summary>
		internal int Height
		{
			get
			{
				int result = 0;

				switch(Owner.PaneLayout)
				{
					case ObdelixPaneLayout.plVertical:
						result = fBounds.Right - fBounds.Left;
						break;
                    case ObdelixPaneLayout.plHorizontal:
                        result = fBounds.Bottom - fBounds.Top;
                        break;
				}

				return result;
			}
		}

		public ObdelixPanePart(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority)
		{
			// fParts must exist before CreateParts adds to it. The virtual Initialize runs before
			// the body of any subclass constructor.
			fParts = new ArrayList();
			fOwner = AOwner;
			fParent = AParent;
			fPriority = APriority;
			fState = ObdelixTaskPaneButtonState.isUp;

			Initialize();
			CreateParts();
		}

        private bool disposed = false;
        public bool Disposed
        {
            get { return disposed; }
        }

        /// <summary>
        /// Clears the owner's selection if it points here, disposes the subtree and drops the list
        /// and collection. Setting disposed makes later State assignments no-ops.
        /// </summary>
        public void Dispose()
        {
            if (fOwner != null)
            {
                if (fOwner.SelectedPart == this) fOwner.SelectedPart = null;
            }
            DeleteParts();
			if(fParts != null)
			{
				fParts.Clear();
				fParts = null;
			}          
			if(partsCollection != null)
			{
				partsCollection.Dispose();
				partsCollection = null;
			}          
            disposed = true;
        }

		/// <summary>
		/// Raises OnClick only while fState is isPressed, which DoMouseDown or UpdateState sets
		/// through the State setter.
		/// </summary>
		internal virtual void DoMouseUp(object Sender, int Param, Point MousePt)
		{
			if ( ( fOnClick != null ) && (fState == ObdelixTaskPaneButtonState.isPressed)) 
			{
				fOnClick(this, new System.EventArgs());
			}		
		}

		internal virtual void DoMouseDown(object Sender, int Param, Point MousePt)
		{
			State = ObdelixTaskPaneButtonState.isPressed;
		}

		internal virtual void DoMouseHover(object Sender, int Param, Point MousePt)
		{
			State = ObdelixTaskPaneButtonState.isFocused;
		}

		internal virtual void DoMouseDblClick(object Sender, int Param, Point MousePt)
		{
			if ( fOnDblClick != null )  
			{
				fOnDblClick(this, new System.EventArgs());
			}			
		}
		
		/// <summary>
		/// Backing delegates for the explicit OnClick and OnDblClick event accessors.
		/// </summary>
		private EventHandler fOnClick;
		public event EventHandler OnClick
		{
			add { fOnClick += value; }
			remove { fOnClick -= value; }
		}

		private EventHandler fOnDblClick;
		public event EventHandler OnDblClick
		{
			add { fOnDblClick += value; }
			remove { fOnDblClick -= value; }
		}
	}

	/// <summary>
	/// Used internally
	/// </summary>
	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartButton : ObdelixPanePart
	{
		/// <summary>
		/// Cast to int and passed to Owner.DrawPaneButton as the button image index.
		/// </summary>
		protected ObdelixTaskPaneButton fPaneButton;

		/// <summary>
		/// A plain button: no end padding, fixed width, and no image until a subclass or caller
		/// sets fPaneButton.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize ();
			fBoundsOffsetWidth = 0;
			fFloating = false;
			fPaneButton = ObdelixTaskPaneButton.None;
		}

		public ObdelixPanePartButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
							base(AOwner, AParent, APriority)
		{
		}

		/// <summary>
		/// Fills the whole part rectangle with the owner-drawn button in the current state.
		/// </summary>
		internal override void Paint(Graphics dc)
		{
			Owner.DrawPaneButton(	dc,
									Bounds,
									Owner.Preset,
									((int)fPaneButton),
									State,
									DockStyle.Fill);
		}		
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartDots : ObdelixPanePart
	{
		internal override void Initialize()
		{
			// A fixed-size leaf 6 units wide along the main axis.
			base.Initialize ();
			fBoundsOffsetWidth = 0;
			fDefaultWidth = 6;
		}

		public ObdelixPanePartDots(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}
				
		internal override void Paint(Graphics dc)
		{			
			Owner.DrawDots(dc, Bounds);
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGallery : ObdelixPanePart
	{
		internal ObdelixPanePartGalleryItems fGalleryItems;
		
		internal override void Initialize()
		{
			// Floating, so in its parent's UpdateBounds it receives the space left by fixed
			// siblings.
			base.Initialize ();
			fFloating = true;
			fBoundsOffsetWidth = 0;
			fBoundsOffsetHeight = 0;
			fGalleryItems = null;
			fDefaultHeight = Owner.HeaderHeight - 5;
		}

		/// <summary>
		/// Children in order back, items, next, with priorities 2, 0 and 1. The item strip is
		/// removed first when even default sizes do not fit, then next, then back. fGalleryItems is
		/// built directly so the next button can reach it.
		/// </summary>
		protected override void CreateParts()
		{
			base.CreateParts();
			fGalleryItems = new ObdelixPanePartGalleryItems(Owner, this, 0);
			AddPart(typeof(ObdelixPanePartGalleryButtonBack), 2);
			AddPart(fGalleryItems);
			AddPart(typeof(ObdelixPanePartGalleryButtonNext), 1);
		}

		public ObdelixPanePartGallery(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGalleryButtonBack : ObdelixPanePart
	{
		internal override void Initialize()
		{
			// An 8-unit button whose click moves the owner's start index back by one.
			base.Initialize ();

			fDefaultWidth = 8;
			fDefaultHeight = Owner.HeaderHeight - 5;
			OnClick += new EventHandler(DoAction);
		}
	
		private void DoAction(object sender, EventArgs args)
		{
			Owner.StartIndex--;
		}

		/// <summary>
		/// When the window is already at the first item, UpdateBounds drops this button and gives
		/// its space to the item strip.
		/// </summary>
		protected override bool NeedRemove()
		{
			return Owner.StartIndex <= 0;
		}
		public override int DefaultWidth 
		{
			get	{ return base.DefaultWidth; }
		}
		internal override void Paint(Graphics dc)
		{
			// Image index for DrawPaneButton, chosen by layout.
			int idx = 8;
			if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
			{
				idx += 2;
			}

			Owner.DrawPaneButton(	dc,
									Bounds,
									Owner.Preset,
									idx,
									State,
									DockStyle.Fill);
		}

		public ObdelixPanePartGalleryButtonBack(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGalleryButtonNext : ObdelixPanePart
	{
		/// <summary>
		/// An 8-unit button whose click advances the owner's start index by one.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize ();
			
			fDefaultWidth = 8;
			fDefaultHeight = Owner.HeaderHeight - 5;
			OnClick += new EventHandler(DoAction);
		}

		private void DoAction(object sender, EventArgs args)
		{
			Owner.StartIndex++;
		}

		/// <summary>
		/// The part before this one in the gallery is the item strip, so its Bounds and trimming
		/// are already done in the same UpdateBounds pass before this check runs.
		/// </summary>
		protected override bool NeedRemove()
		{
			bool result = false;
			if(this.fParent is ObdelixPanePartGallery)
			{
				ObdelixPanePartGalleryItems items = (this.fParent as ObdelixPanePartGallery).fGalleryItems;
				if ((items != null) && (items.Parts != null) && 
					(Owner.PaneItems != null))
				{
			
					// Removed once the last item is visible. Example: 10 items, StartIndex 3 and 7
					// items shown gives 3 + 7 >= 10.
					result = Owner.StartIndex + items.Parts.Count >= Owner.PaneItems.Count;
				}
			}
			return result;
		}
		public override int DefaultWidth 
		{
			get	{ return base.DefaultWidth; }
		}
		internal override void Paint(Graphics dc)
		{
			// Image index for DrawPaneButton, offset by layout.
			int idx = 8;
			switch(Owner.PaneLayout)
			{
				case ObdelixPaneLayout.plVertical:
                    idx += 3;
                    break;
				case ObdelixPaneLayout.plHorizontal:
                    idx += 1;
                    break;
			}
			Owner.DrawPaneButton(	dc,
									Bounds,
									Owner.Preset,
									idx,
									State,
									DockStyle.Fill);	
		}

		public ObdelixPanePartGalleryButtonNext(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}	
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGalleryItem : ObdelixPanePart
	{
		/// <summary>
		/// Index into Owner.PaneItems. It is still 0 while the constructor's CreateParts runs; the
		/// later Bounds assignment rebuilds the children with the assigned index.
		/// </summary>
		private int fCurrentItemIndex;

		internal override void Initialize()
		{
			// Items float, and have 4 units of padding on the main axis and 4-unit gaps between
			// icon and caption. A click goes to Owner.DoActionShowForm.
			base.Initialize ();

			fFloating = true;
			fBoundsOffsetWidth = 0;
			fBoundsOffsetHeight = 0;
			switch(Owner.PaneLayout)
			{
                case ObdelixPaneLayout.plVertical:
                    fBoundsOffsetHeight = 4;
                    break;
                case ObdelixPaneLayout.plHorizontal:
                    fBoundsOffsetWidth = 4;
                    break;
			}
			fIntervalOffset = 4;

			fDefaultHeight = Owner.HeaderHeight - 5;
			OnClick += new EventHandler(Owner.DoActionShowForm);
		}

		/// <summary>
		/// Returns the item index, not the list position, so the icon and caption children look up
		/// their image and text through fParent.IndexOf().
		/// </summary>
		public override int IndexOf()
		{
			return fCurrentItemIndex;
		}

		/// <summary>
		/// Collapsed size: the first child (icon if present, else the 0-width caption) plus one
		/// padding, so an item can shrink to just its icon.
		/// </summary>
		public override int DefaultWidth 
		{
			get
			{
				int result = 0;

				if(fParts.Count > 0)
				{
					if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
					{
						result = fBoundsOffsetHeight + Parts[0].DefaultWidth;
					}
					else
					{
						result = fBoundsOffsetWidth +  Parts[0].DefaultWidth;
					}
				}
				else
				{
					result = fDefaultWidth;
				}

				return result;
			}
		}

		/// <summary>
		/// The whole item is one hit target; its icon and caption are never returned.
		/// </summary>
		internal override ObdelixPanePart FindPart(Point ACursorPos)
		{
			ObdelixPanePart result = null;

			if(fBounds.Contains(ACursorPos))
			{
				result = this;
			}

			return result;
		}

		/// <summary>
		/// Adds an icon only when the owner enables one for this index; the caption is always
		/// added.
		/// </summary>
		protected override void CreateParts()
		{
			base.CreateParts();

			if(Owner.EnableIcon(fCurrentItemIndex))
			{
				AddPart(typeof(ObdelixPanePartGalleryItemIcon), 2);
			}

			AddPart(typeof(ObdelixPanePartGalleryItemCaption), 1);
		}

		/// <summary>
		/// Draw order is active-item fill and darker border, then the hover or pressed overlay,
		/// then the icon and caption on top.
		/// </summary>
		internal override void Paint(Graphics dc)
		{
			if(Owner.IsActiveIndex(fCurrentItemIndex))
			{
				ButtonColor ct = Owner.fBtnColor;
				Pen p = new Pen(Utils.DarkerColor(ct.FocusedEnd, 10));
				SolidBrush b = new SolidBrush(ct.FocusedEnd);
				dc.FillRectangle(b, fBounds);
				dc.DrawRectangle(p, fBounds);
				b.Dispose();
				p.Dispose();
			}

			switch(State)
			{
				case ObdelixTaskPaneButtonState.isFocused:
				{
					TaskItemColor tic = Owner.fItemColor;
					SolidBrush b = new SolidBrush(tic.Selected);
					dc.FillRectangle(b, fBounds);
					b.Dispose();		
					break;
				}
				case ObdelixTaskPaneButtonState.isPressed:
				{
					TaskItemColor tic = Owner.fItemColor;
					SolidBrush b = new SolidBrush(tic.Pressed);
					dc.FillRectangle(b, fBounds);
					b.Dispose();		
					break;
				}
			}

			base.Paint(dc);
		}

		internal int CurrentItemIndex 
		{
			get
			{
				return fCurrentItemIndex;
			}
			// For the active index, fState is written directly, skipping the Disabled check and
			// the repaint notification of the State setter.
			set
			{
				fCurrentItemIndex = value;
				if(Owner.IsActiveIndex(fCurrentItemIndex))
				{
					fState = fFixedState;
				}
			}
		}

		public ObdelixPanePartGalleryItem(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
								base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGalleryItemCaption : ObdelixPanePart
	{
		internal override void Initialize()
		{
			// Floating with width 0, so it takes whatever main-axis space the icon leaves inside
			// the item.
			base.Initialize ();

			fFloating = true;
			fDefaultWidth = 0;
			fDefaultHeight = Owner.HeaderHeight - 5;
		}

		public override int RequiredWidth
		{
			get
			{
				// Text width of the parent item's entry plus this part's gap (1 from base
				// Initialize).
				return Owner.GetItemTextSize(fParent.IndexOf()).Width + fIntervalOffset;
			}
		}

		/// <summary>
		/// The base call only fills the out values; they are replaced by the text width and fixed
		/// height.
		/// </summary>
		internal override void GetRequiredSize(out int width, out int height)
		{
			base.GetRequiredSize (out width, out height);
			width = RequiredWidth;
			height = fDefaultHeight;
		}

		internal override void Paint(Graphics dc)
		{
			// Uses the parent item's state, so the text style follows the item's highlight.
			Owner.DrawPaneTextIndex(dc, fBounds, fParent.IndexOf(), fParent.State);
		}

		public ObdelixPanePartGalleryItemCaption(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
								base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGalleryItemIcon : ObdelixPanePart
	{
		internal override void Initialize()
		{
			base.Initialize ();

			// A leaf sized to the owner's task icon.
			fDefaultHeight = Owner.TaskIconHeight;
			fDefaultWidth = Owner.TaskIconWidth;
		}

		internal override void Paint(Graphics dc)
		{
			Owner.DrawIconIndex(dc, fBounds, fParent.IndexOf());
		}

		public ObdelixPanePartGalleryItemIcon(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
								base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartGalleryItems : ObdelixPanePart
	{
		/// <summary>
		/// fStartIndex counts items dropped from the front; fEndIndex is the list index of the last
		/// item kept.
		/// </summary>
		private int fStartIndex;  
		private int fEndIndex;
		/// <summary>
		/// Main-axis width of items from AIndex on: full required width for each, except the one
		/// judged last, which counts at its collapsed DefaultWidth.
		/// </summary>
		private int RequiredWidthFromIndex(int AIndex)
		{
			int result = 0;
			ObdelixPanePart part;

			for(int p = AIndex; p < fParts.Count; p++)
			{
				part = (ObdelixPanePart)fParts[p];
				bool isLast = part.IndexOf() == fParts.Count - 1;
				if(isLast)
				{
					result += part.DefaultWidth;
				}
				else
				{
					result += part.RequiredWidth;
				}
			}
			return result;
		}

		/// <summary>
		/// Custom layout that shows a window of items instead of trimming by priority. dw is
		/// computed once, so when all items do not fit, the front loop drops up to Owner.StartIndex
		/// items; when they fit, none are dropped.
		/// </summary>
		private void UpdateBounds_1()
		{
			fStartIndex = 0;
			fEndIndex = int.MaxValue;

			int w = Width;

			switch(Owner.PaneLayout)
			{
				case ObdelixPaneLayout.plVertical:
					w -= fBoundsOffsetHeight *2;
					break;
				case ObdelixPaneLayout.plHorizontal:
					w -= fBoundsOffsetWidth * 2;
					break;
			}

			int dw = RequiredWidthFromIndex(0);

			while((fStartIndex < Owner.StartIndex) && (fParts.Count > 0) && dw > w)
			{
				fStartIndex++;
				((ObdelixPanePart)(fParts[0])).Dispose();
				fParts.RemoveAt(0);
			}
			
			int x = 0;
			int i = 0;
			ObdelixPanePart part;
			int partSize;
			// Keeps items at full required width, each followed by a gap, while they fit. The
			// first that does not fit is kept only if its collapsed width fits. Example: w 100,
			// gap 4, widths 40: items 0 and 1 fit (x reaches 88), and item 2 stays only if its
			// collapsed width is at most 12.
			while(i < fParts.Count)
			{
				part = (ObdelixPanePart)fParts[i];
				partSize = part.RequiredWidth;
				if(x + partSize > w)
				{
					partSize = part.DefaultWidth;
					if(!(x + partSize > w))
					{
						fEndIndex = i;
					}
					break;
				}
				x += partSize + fIntervalOffset;
				fEndIndex = i;
				
				i++;
			}
			
			// Disposes every item after fEndIndex, working from the end of the list.
			while((fParts.Count > 0) && (fParts.Count - 1 > fEndIndex))
			{
				((ObdelixPanePart)(fParts[fParts.Count - 1])).Dispose();
				fParts.RemoveAt(fParts.Count - 1);
			}	
			// Writes back how many items were actually skipped, so Owner.StartIndex matches what
			// is shown and the next button's check uses it.
			Owner.fStartIndex = fStartIndex;

			int px = fBounds.Left + fBoundsOffsetWidth;
			int py = fBounds.Top + fBoundsOffsetHeight;
			if(fParts.Count > 0)
			{
				i = 0;
				while(i < fParts.Count)
				{
					part = (ObdelixPanePart)fParts[i];
					int prs, prw;
					// prs receives the main-axis size and prw the cross-axis size used for
					// centring.
					part.GetRequiredSize(out prs, out prw);
					Rectangle pbounds = new Rectangle(0,0,0,0);
					switch(Owner.PaneLayout)
					{
						case ObdelixPaneLayout.plVertical:
							pbounds.X = px + (fBounds.Width - prw)/2;
							pbounds.Y = py;
							pbounds.Width = prw;

							// The last item stretches to the far edge minus padding, taking any
							// slack.
							if(i == fParts.Count - 1)
								pbounds.Height = fBounds.Bottom - fBoundsOffsetHeight - pbounds.Y;
							else pbounds.Height = prs;

							if(pbounds.Height > 0) py = pbounds.Bottom + fIntervalOffset;
							break;
						case ObdelixPaneLayout.plHorizontal:
							pbounds.X = px;
							pbounds.Y = py + (fBounds.Height - prw)/2;
							pbounds.Height = prw;

							if(i == fParts.Count - 1)
								pbounds.Width = fBounds.Right - fBoundsOffsetWidth - pbounds.X;
							else pbounds.Width = prs;

							if(pbounds.Width > 0) px = pbounds.Right + fIntervalOffset;
							break;
					}
					if(pbounds.Width == 0)
					{
						fParts.Remove(part);
						part.Dispose();
					}
					else part.Bounds = pbounds;
					i++;
				}
			}
		}

		/// <summary>
		/// Replaces the base priority-trimming layout with the windowed layout above.
		/// </summary>
		protected override void UpdateBounds() 
		{
			UpdateBounds_1();
		}
		
		/// <summary>
		/// Reports only the first item's collapsed width plus padding, so a parent can shrink the
		/// strip to a single item before removing it.
		/// </summary>
		public override int DefaultWidth 
		{
			get
			{
				int result = 0;

				if(fParts.Count > 0)
				{
					if(Owner.PaneLayout == ObdelixPaneLayout.plVertical)
					{
						result = fBoundsOffsetHeight * 2 + Parts[0].DefaultWidth;
					}
					else
					{
						result = fBoundsOffsetWidth * 2 +  Parts[0].DefaultWidth;
					}
				}
				else
				{
					result = fDefaultWidth;
				}

				return result;
			}
		}

		internal override void Initialize()
		{
			base.Initialize ();

			fFloating = true;
			fBoundsOffsetWidth = 0;
			fBoundsOffsetHeight = 0;
			fDefaultHeight = Owner.HeaderHeight - 5;
			fIntervalOffset = 4;
		}

		/// <summary>
		/// One item per Owner.PaneItems entry, with priority Count - i, so earlier items rank
		/// higher (3 items give 3, 2, 1). With no entries, a single item at index 0 is added.
		/// </summary>
		protected override void CreateParts()
		{
			base.CreateParts();

			ArrayList items = Owner.PaneItems;
			if((items != null) && (items.Count > 0))
			{
				for(int i = 0; i < items.Count; i++)
				{
					ObdelixPanePartGalleryItem item = AddPart(typeof(ObdelixPanePartGalleryItem), items.Count - i) as ObdelixPanePartGalleryItem;
					item.CurrentItemIndex = i;
				}
			}
			else
			{
				AddPart(typeof(ObdelixPanePartGalleryItem), 1);
			}
		}

		/// <summary>
		/// After each item except the last, a separator is drawn into the gap that follows it,
		/// using fIntervalOffset as its thickness.
		/// </summary>
		internal override void Paint(Graphics dc)
		{
			for(int I = 0; I < fParts.Count; I ++)
			{
				ObdelixPanePart part = (ObdelixPanePart)fParts[I];
				part.Paint(dc);
				
				if(I < fParts.Count - 1)
				{
					Rectangle fRect = part.Bounds;
					switch(Owner.PaneLayout)
					{
						case ObdelixPaneLayout.plVertical:
							Owner.DrawSeparator(dc, new Rectangle(fRect.Left, fRect.Bottom + 1, fRect.Width, fIntervalOffset));
							break;
						case ObdelixPaneLayout.plHorizontal:
							Owner.DrawSeparator(dc, new Rectangle(fRect.Right + 1, fRect.Top, fIntervalOffset, fRect.Height));
							break;
					}
				}
			}
			base.Paint(dc);
		}

		public ObdelixPanePartGalleryItems(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartIcon : ObdelixPanePart
	{
		internal override void Initialize()
		{
			base.Initialize ();
			fBoundsOffsetWidth = 0;
			fDefaultWidth = Owner.TaskIconWidth;
			fDefaultHeight = Owner.TaskIconHeight;
		}

		/// <summary>
		/// Disabled whenever the owner reports no icon for index -1.
		/// </summary>
		protected override bool Disabled()
		{
			return !Owner.EnableIcon(-1);
		}
		
		internal override void Paint(Graphics dc)
		{
			// The base call paints no children since this part is a leaf; the owner's icon is then
			// drawn into fBounds.
			base.Paint (dc);

			Owner.DrawIcon(dc, fBounds);
		}

		public ObdelixPanePartIcon(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}
	}

	//----------------------------------------------------------------------------------
	internal class ObdelixPanePartIconPlace : ObdelixPanePart
	{
		internal override void Initialize()
		{
			base.Initialize ();

			// Adds 4 units on each end, so with a single icon child its DefaultWidth is the icon
			// width plus 8.
			fBoundsOffsetWidth = 4;
		}

		protected override void CreateParts()
		{
			base.CreateParts();
			// Holds exactly one icon child at priority 0.
			AddPart(typeof(ObdelixPanePartIcon), 0);
		}

		public ObdelixPanePartIconPlace(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority):
			base(AOwner, AParent, APriority)
		{
		}
	}
}
