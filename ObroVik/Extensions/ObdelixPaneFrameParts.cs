/*
 * Builds the pane's frame as a tree of parts and lays it out, hit-tests it and paints it.
 * ObdelixPanePartMain is the root: its CreateParts picks the header, splitter and form-area
 * children from the owner pane's hidden, minimized and layout state, and its UpdateBounds cuts its
 * rectangle into one rectangle per child. Each header part fills itself with buttons, caption and
 * separator parts through AddPart, and each button wires its OnClick to a DoAction method on the
 * owner. All drawing goes back to the owner's Draw methods. ObdelixMSOTheme is a message-only
 * native window that reads a theme index from the current user's registry and tells an
 * ObdelixTheme to refresh when certain messages arrive.
 */
using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
    #region ObdelixPanePartHeader class

    /// <summary>
    /// Header part used when the owner enables the minimize region; its children depend on whether
    /// the pane is minimized.
    /// </summary>
    internal class ObdelixPanePartHeader: ObdelixPanePart
    {
        public ObdelixPanePartHeader(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        /// <summary>
        /// In the minimized state, both bounds offsets are reset to 0 and then set to 2 only along
        /// the layout's axis: 2 wide for plHorizontal, 2 high for plVertical. Any other layout
        /// leaves both at 0.
        /// </summary>
        internal override void Initialize()
        {
            base.Initialize();

            if (Owner.IsMinimizedState())
            {
                fBoundsOffsetWidth  = 0;
                fBoundsOffsetHeight = 0;

                switch (Owner.PaneLayout)
                {
                    case ObdelixPaneLayout.plHorizontal:
                        fBoundsOffsetWidth  = 2;
                        break;

                    case ObdelixPaneLayout.plVertical:
                        fBoundsOffsetHeight = 2;
                        break;
                }
            }
        }

        /// <summary>
        /// When minimized, the same gallery, separator and optional minimize button are added with
        /// the same numbers, but in reverse order for vertical and horizontal layouts. When not
        /// minimized, the combined menu-and-caption part is always added, with navigation, close
        /// and minimize parts only when the owner enables them.
        /// </summary>
        protected override void CreateParts()
        {
            base.CreateParts();

            if (Owner.IsMinimizedState())
            {
                switch (Owner.PaneLayout)
                {
                    case ObdelixPaneLayout.plVertical:
                        if (Owner.EnableMinimize())
                            AddPart(typeof(ObdelixPanePartMinimizeButton), 2);

                        AddPart(typeof(ObdelixPanePartSeparator),    1);
                        AddPart(typeof(ObdelixPanePartGallery),      0);
                        break;
                        
                    case ObdelixPaneLayout.plHorizontal:
                        AddPart(typeof(ObdelixPanePartGallery),      0);
                        AddPart(typeof(ObdelixPanePartSeparator),    1);
 
                        if (Owner.EnableMinimize())
                            AddPart(typeof(ObdelixPanePartMinimizeButton), 2);
                        break;
                }
            }
            else
            {
                if (Owner.EnableNavigation())
                    AddPart(typeof(ObdelixPanePartNavigateButtons),  0);

                AddPart(typeof(ObdelixPanePartMenuAndCaptionEx), 3);

                if (Owner.EnableClose())
                    AddPart(typeof(ObdelixPanePartCloseButton), 1);

                if (Owner.EnableMinimize())
                    AddPart(typeof(ObdelixPanePartMinimizeButton)  , 2);
            }
        }

        /// <summary>
        /// The owner draws the header background over the whole bounds first, so the child parts
        /// painted by the base call land on top of it.
        /// </summary>
        internal override void Paint(Graphics dc)
        {
            Owner.DrawPane(dc, fBounds);
            base.Paint (dc);
        }
    }

    #endregion

    #region ObdelixPanePartHeaderOlder class

    /// <summary>
    /// Header part used when the owner does not enable the minimize region. It has a caption,
    /// optional navigation and menu parts, and an optional close button.
    /// </summary>
    internal class ObdelixPanePartHeaderOlder: ObdelixPanePart
    {
        public ObdelixPanePartHeaderOlder(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();
        }

        /// <summary>
        /// With navigation enabled, the tpsDefault preset gets a separate caption and menu button,
        /// numbered 3 and 4; any other preset gets one combined menu-and-caption part. Without
        /// navigation there is only a plain caption, and so no menu.
        /// </summary>
        protected override void CreateParts()
        {
            base.CreateParts();

            if (Owner.EnableNavigation())
            {
                AddPart(typeof(ObdelixPanePartNavigateButtons),  1);

                if (Owner.Preset == ObdelixTaskPanePreset.tpsDefault)
                {
                    AddPart(typeof(ObdelixPanePartCaption),        3);
                    AddPart(typeof(ObdelixPanePartMenuButton),     4);
                }
                else
                    AddPart(typeof(ObdelixPanePartMenuAndCaption), 3);
            }
            else
                AddPart(typeof(ObdelixPanePartCaption) ,       3);

            if (Owner.EnableClose())
                AddPart(typeof(ObdelixPanePartCloseButton), 0);
        }

        internal override void Paint(Graphics dc)
        {
            Owner.DrawPane(dc, fBounds);
            base.Paint (dc);
        }
    }

    #endregion

    #region ObdelixPanePartSplitterButton class

    /// <summary>
    /// Small button inside the splitter bar; clicking it runs the owner's hide action.
    /// </summary>
    internal class ObdelixPanePartSplitterButton: ObdelixPanePart
    {
        public ObdelixPanePartSplitterButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fEnableDrag = false;
            OnClick += new EventHandler(Owner.DoActionHide);
        }

        /// <summary>
        /// Only the owner's splitter-button drawing is used, based on the current state; the base
        /// Paint is not called.
        /// </summary>
        internal override void Paint( Graphics dc)
        {
            Owner.DrawSplitterButton(dc, fBounds, fState);
        }

        /// <summary>
        /// Resets the cursor to the default on mouse move, so the split cursor set by the parent
        /// splitter does not show over the button.
        /// </summary>
        internal override void DoMouseHover(object Sender, int Param, Point MousePt)
        {
            base.DoMouseHover(Sender, Param, MousePt);
            if (Param == (int)WindowsAPI.Messages.WM_MOUSEMOVE)
                Owner.SetMouseCursor(Cursors.Default);
        }
    }
    #endregion
    
    #region ObdelixPanePartSplitter class

    /// <summary>
    /// Bar between the pane and the form that starts a drag ruler on mouse-down and can hold one
    /// splitter button.
    /// </summary>
    internal class ObdelixPanePartSplitter: ObdelixPanePart
    {
        /// <summary>
        /// The single optional child button. CreateParts and DeleteParts keep it in step with the
        /// part list, and FindPart, UpdateBounds, Paint and DoMouseDblClick all check it for null.
        /// </summary>
        private ObdelixPanePartSplitterButton fSplitterButton = null;

        public ObdelixPanePartSplitter(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fEnableDrag = false;
            // Double-clicking the splitter runs the same hide action as clicking its button;
            // DoMouseDblClick below decides when this can happen.
            OnDblClick += new EventHandler(Owner.DoActionHide);
        }

        /// <summary>
        /// The button exists only when the pane is not minimized and either the owner shows a split
        /// button or the pane is hidden. The field is cleared first, so a rebuild that creates no
        /// button leaves no stale reference.
        /// </summary>
        protected override void CreateParts()
        {
            base.CreateParts();
            fSplitterButton = null;

            if (!Owner.IsMinimizedState())
                if (Owner.IsSplitButtonVisible() || Owner.IsHiddenState())
                {
                    fSplitterButton = new ObdelixPanePartSplitterButton(Owner, this, 0);
                    AddPart(fSplitterButton);
                }
        }
        protected override void DeleteParts()
        {
            base.DeleteParts();
            fSplitterButton = null;
        }

        /// <summary>
        /// The button is tested first, with a hit area grown by 1 pixel on every side. For example,
        /// a button at (0,82,4,36) accepts clicks anywhere in (-1,81,6,38). Otherwise the splitter
        /// answers for its own bounds, and null is returned outside it.
        /// </summary>
        internal override ObdelixPanePart FindPart(Point ACursorPos)
        {
            ObdelixPanePart Result = null;

            if (fSplitterButton != null)
            {
                Rectangle R = fSplitterButton.Bounds;
                R.Inflate(1, 1);
                if (R.Contains(ACursorPos))
                    Result = fSplitterButton;
            }
            if (Result == null)
                if (fBounds.Contains(ACursorPos))
                    Result = this;

            return Result;
        }

        /// <summary>
        /// The setter stores the state directly and resets the cursor to the default when the state
        /// returns to isUp, so the split cursor does not stay after the mouse leaves or is
        /// released.
        /// </summary>
        internal override ObdelixTaskPaneButtonState State
        {
            get { return base.State; }
            set
            {
                if (fState != value)
                {
                    fState = value;
                    if (fState == ObdelixTaskPaneButtonState.isUp)
                        Owner.SetMouseCursor(Cursors.Default);
                }
            }
        }

        /// <summary>
        /// On mouse move the cursor follows the splitter's direction: vertical-split for Left and
        /// Right layouts, horizontal-split for Top and Bottom, and the default for any other
        /// layout.
        /// </summary>
        internal override void DoMouseHover(object Sender, int Param, Point MousePt)
        {
            base.DoMouseHover(Sender, Param, MousePt);
            if (Param == (int)WindowsAPI.Messages.WM_MOUSEMOVE)
            {
                Cursor C = Cursors.Default;

                switch (Owner.FormLayout)
                {
                    case OBDELIXWindowLayout.Left:
                    case OBDELIXWindowLayout.Right:
                        C = Cursors.VSplit;
                        break;

                    case OBDELIXWindowLayout.Top:
                    case OBDELIXWindowLayout.Bottom:
                        C = Cursors.HSplit;
                        break;
                }
                Owner.SetMouseCursor(C);
            }
        }
        /// <summary>
        /// After the base handling, the owner creates the drag ruler from the splitter's current
        /// bounds.
        /// </summary>
        internal override void DoMouseDown(object Sender, int Param, Point MousePt)
        {
            base.DoMouseDown(Sender, Param, MousePt);
            Owner.CreateSplitterRuler(fBounds);
        }

        /// <summary>
        /// The base double-click handling runs only when a splitter button exists, so a
        /// double-click on a splitter without one does nothing here.
        /// </summary>
        internal override void DoMouseDblClick(object Sender, int Param, Point MousePt)
        {
            if (fSplitterButton != null)
                base.DoMouseDblClick(Sender, Param, MousePt);
        }

        /// <summary>
        /// Places the button. In the hidden state it covers the whole splitter. Otherwise it is a
        /// 4x36 strip centred along the splitter's long side, then shifted by the splitter's
        /// origin. For example, for a Left layout with bounds (196,0,4,400), R starts as
        /// (0,182,4,36) and ends at (196,182,4,36). Any other layout gets an empty rectangle.
        /// </summary>
        protected override void UpdateBounds()
        {
            if (fSplitterButton != null)
            {
                Rectangle R;

                if (Owner.IsHiddenState())
                    R = fBounds;
                else
                {
                    int W = fBounds.Width;
                    int H = fBounds.Height;

                    switch (Owner.FormLayout)
                    {
                        case OBDELIXWindowLayout.Left:
                        case OBDELIXWindowLayout.Right:
                            R = new Rectangle(0, H/2-18, 4, 36);
                            break;

                        case OBDELIXWindowLayout.Top:
                        case OBDELIXWindowLayout.Bottom:
                            R = new Rectangle(W/2-18, 0, 36, 4);
                            break;

                        default:
                            R = new Rectangle(0, 0, 0, 0);
                            break;
                    }
                    R.X += fBounds.Left;
                    R.Y += fBounds.Top;
                }
                fSplitterButton.Bounds = R;
            }
        }
        /// <summary>
        /// Paints the bar, then the button on top of it.
        /// </summary>
        internal override void Paint(Graphics dc)
        {
            Owner.DrawSplitter(dc, fBounds);
            if (fSplitterButton != null)
                fSplitterButton.Paint(dc);
        }
    }
    #endregion
    
    #region ObdelixPanePartFormArea class

    /// <summary>
    /// Area that holds the hosted form. It draws the border and positions the form, but is
    /// invisible to hit-testing.
    /// </summary>
    internal class ObdelixPanePartFormArea: ObdelixPanePart
    {
        /// <summary>
        /// Inner rectangle that UpdateBounds derives from the part's bounds and hands to the owner
        /// for the form's position.
        /// </summary>
        private Rectangle fClientBounds = new Rectangle(0, 0, 0, 0);

        public ObdelixPanePartFormArea(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();
            fEnableDrag = false;
        }

        /// <summary>
        /// Always returns null, so points over the form area are never claimed by a pane part.
        /// </summary>
        internal override ObdelixPanePart FindPart(Point ACursorPos)
        {
            return null;
        }

        internal Rectangle ClientBounds
        {
            get {return fClientBounds;}
        }

        /// <summary>
        /// With a positive region border size, the client rectangle is shrunk by that size on every
        /// side. For example, (0,24,200,376) with size 2 becomes (2,26,196,372). With no border and
        /// a visible header, it only moves down 1 pixel and loses 1 pixel of height. The owner then
        /// moves the form to the result.
        /// </summary>
        protected override void UpdateBounds()
        {
            int HB = Owner.RegionBorderSize;

            fClientBounds = fBounds;
            if (HB > 0)
                fClientBounds.Inflate(-HB, -HB);
            else
                if (Owner.IsHeaderVisible())
                {
                    fClientBounds.Height -= 1;
                    fClientBounds.Y      += 1;
                }

            Owner.UpdateFormPosition(fClientBounds);
        }

        /// <summary>
        /// Unless the pane is minimized, the client rectangle, shifted by X and Y, is cut out of
        /// the supplied region, leaving a hole where the form sits. A null region is ignored.
        /// </summary>
        internal override void UpdateRegion(Region ARegion, int X, int Y)
        {
            if (!Owner.IsMinimizedState())
                if (ARegion != null)
                    ARegion.Exclude(new Rectangle(fClientBounds.Left+X, fClientBounds.Top+Y, fClientBounds.Width, fClientBounds.Height));
        }

        internal override void Paint(Graphics dc)
        {
            // Width and height are reduced by 1 so that the 1-pixel border's right and bottom
            // edges fall inside the bounds.
            Owner.DrawBorder(dc, new Rectangle(fBounds.Left, fBounds.Top, fBounds.Width-1, fBounds.Height-1), 1);
        }
    }
    #endregion

    #region ObdelixPanePartMain class

    /// <summary>
    /// Root part that decides which of header, splitter and form area exist and gives each its
    /// rectangle.
    /// </summary>
    internal class ObdelixPanePartMain : ObdelixPanePart
    {
        /// <summary>
        /// References to the children of the current layout. They are null for any part the current
        /// state does not create, and UpdateBounds and Paint skip null ones.
        /// </summary>
        private ObdelixPanePart fFormAreaPart = null;
        private ObdelixPanePart fSplitterPart = null;
        private ObdelixPanePart fHeaderPart   = null;

        public ObdelixPanePartMain(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        /// <summary>
        /// Zeroes the default size, the bounds offsets and the interval offset inherited from the
        /// base Initialize.
        /// </summary>
        internal override void Initialize()
        {
            base.Initialize();

            fDefaultWidth       = 0;
            fDefaultHeight      = 0;
            fBoundsOffsetWidth  = 0;
            fBoundsOffsetHeight = 0;
            fIntervalOffset     = 0;
        }

        /// <summary>
        /// In the hidden state only a splitter is created. Otherwise the header is the new style
        /// when the minimize region is enabled and the older style when not. The splitter follows
        /// the owner's visibility flag, and the form area is left out when minimized or in client
        /// layout. The fields are cleared first so that absent parts stay null.
        /// </summary>
        protected override void CreateParts()
        {
            base.CreateParts ();
            fFormAreaPart = null;
            fSplitterPart = null;
            fHeaderPart   = null;

            if (Owner.IsHiddenState())
            {
                fSplitterPart = new ObdelixPanePartSplitter(Owner, this, 0);
                AddPart(fSplitterPart);
            }
            else
            {
                // task pane header
                if (Owner.IsHeaderVisible())
                {
                    if (Owner.EnableMinimizeRegion())
                        fHeaderPart = new ObdelixPanePartHeader      (Owner, this, 1);
                    else
                        fHeaderPart = new ObdelixPanePartHeaderOlder     (Owner, this, 1);
                    AddPart(fHeaderPart);
                }

                // splitter
                if (Owner.IsSplitterVisible() )
                {
                    fSplitterPart = new ObdelixPanePartSplitter (Owner, this, 0);
                    AddPart(fSplitterPart);
                }

                // form area
                if (!Owner.IsMinimizedState() && !Owner.IsClientLayout())
                {
                    fFormAreaPart = new ObdelixPanePartFormArea(Owner, this, 2);
                    AddPart(fFormAreaPart);
                }
            }
        }

        protected override void DeleteParts()
        {
            base.DeleteParts();
            fFormAreaPart = null;
            fSplitterPart = null;
            fHeaderPart   = null;
        }

        /// <summary>
        /// Starts from the bounds minus the pane offset on each side. For example, (0,0,200,400)
        /// with a zero offset gives cw (0,0,200,400). The header rectangle rBar and the splitter
        /// rectangle sBar begin as copies of cw and are then trimmed per layout. Splitter depth and
        /// header height count as 0 when those parts are hidden.
        /// </summary>
        protected override void UpdateBounds()
        {
            OBDELIXWindowLayout fLayout = Owner.FormLayout;
            OBDELIXRect         Offset  = Owner.PaneOffset;

            int SplitterDepth = 0;
            if (Owner.IsSplitterVisible())
                SplitterDepth = Owner.SplitterDepth.Normal;
            int HeaderHeight = 0;
            if (Owner.IsHeaderVisible())
                HeaderHeight = Owner.HeaderHeight;

            Rectangle cw    = new Rectangle(
                fBounds.Left + Offset.Left, 
                fBounds.Top  + Offset.Top,
                fBounds.Width  - (Offset.Left + Offset.Right), 
                fBounds .Height- (Offset.Top  + Offset.Bottom)
            );
            Rectangle sBar  = cw;
            Rectangle rBar  = cw;

            // When hidden, all three rectangles stay equal to cw; only the splitter exists in that
            // state, so it gets the whole area.
            if (Owner.IsHiddenState())
            {
                //do nothing
            }
            else
                if (Owner.IsMinimizedState())
                {
                    // In the minimized state the pane is just a header strip plus a splitter. For
                    // Left, the header is at the outer edge and the splitter sits right after it.
                    // For Right, the splitter comes first and the header follows it. Top and
                    // Bottom do the same vertically. The form area rectangle is left unchanged
                    // because no form area exists when minimized.
                    switch (fLayout)
                    {
                        case OBDELIXWindowLayout.Left:
                            rBar.Width  = HeaderHeight;
                            sBar.X      = rBar.Right;
                            sBar.Width  = SplitterDepth;
                            break;

                        case OBDELIXWindowLayout.Right:
                            rBar.X    += SplitterDepth;
                            rBar.Width = HeaderHeight;
                            sBar.Width = SplitterDepth;
                            break;

                        case OBDELIXWindowLayout.Top:
                            rBar.Height = HeaderHeight;
                            sBar.Y      = rBar.Bottom;
                            sBar.Height = SplitterDepth;
                            break;

                        case OBDELIXWindowLayout.Bottom:
                            rBar.Y     += SplitterDepth;
                            rBar.Height = HeaderHeight;
                            sBar.Height = SplitterDepth;
                            break;
                    }
                }
                else
                    switch (fLayout)
                    {
                        case OBDELIXWindowLayout.Client:
                        case OBDELIXWindowLayout.DockLeft:
                        case OBDELIXWindowLayout.DockRight:
                        case OBDELIXWindowLayout.DockTop:
                        case OBDELIXWindowLayout.DockBottom:
                            // In client layout the header runs along the top and the splitter
                            // along the bottom edge. Otherwise the header is on top and the form
                            // area starts below it.
                            if (Owner.IsClientLayout())
                            {
                                rBar.Height = HeaderHeight;
                                sBar.Y      = sBar.Bottom - SplitterDepth;
                                sBar.Height = SplitterDepth;
                            }
                            else
                            {
                                rBar.Height = HeaderHeight;
                                cw.Height  -= HeaderHeight;
                                cw.Y       += HeaderHeight;
                            }
                            break;

                        // For example, with cw (0,0,200,400), splitter 4 and header 24: rBar
                        // becomes (0,0,196,24), cw becomes (0,24,196,376), and sBar becomes
                        // (196,0,4,400) along the right edge.
                        case OBDELIXWindowLayout.Left:
                            rBar.Width -= SplitterDepth;
                            rBar.Height = HeaderHeight;
                            cw.Height  -= HeaderHeight;
                            cw.Y       += HeaderHeight;
                            cw.Width   -= SplitterDepth;
                            sBar.X      = sBar.Right - SplitterDepth;
                            sBar.Width  = SplitterDepth;
                            break;

                        // Mirror of Left: the splitter stays at the left edge, and the header and
                        // form area both move right by the splitter depth.
                        case OBDELIXWindowLayout.Right:
                            rBar.Width -= SplitterDepth;
                            rBar.X     += SplitterDepth;
                            rBar.Height = HeaderHeight;
                            cw.Height -= HeaderHeight;
                            cw.Y      += HeaderHeight;
                            cw.Width  -= SplitterDepth;
                            cw.X      += SplitterDepth;
                            sBar.Width = SplitterDepth;
                            break;

                        // The header is on top, and the splitter takes the bottom SplitterDepth
                        // rows. The form area lies between them, so its height loses both values.
                        case OBDELIXWindowLayout.Top:
                            rBar.Height = HeaderHeight;
                            cw.Height  -= HeaderHeight + SplitterDepth;
                            cw.Y       += HeaderHeight;
                            sBar.Y      = sBar.Bottom - SplitterDepth;
                            sBar.Height = SplitterDepth;
                            break;

                        // The splitter takes the top rows, the header sits right below it, and the
                        // form area starts after both.
                        case OBDELIXWindowLayout.Bottom:
                            sBar.Height = SplitterDepth;
                            rBar.Y      = rBar.Top + SplitterDepth;
                            rBar.Height = HeaderHeight;
                            cw.Height  -= SplitterDepth + HeaderHeight;
                            cw.Y       += SplitterDepth + HeaderHeight;
                            break;
                    }

            // Each existing child gets its rectangle; parts not created in this state are skipped.
            if (fFormAreaPart != null)
                fFormAreaPart.Bounds = cw;
            if (fHeaderPart != null)
                fHeaderPart.Bounds = rBar;
            if (fSplitterPart != null)
                fSplitterPart.Bounds = sBar;
        }

        /// <summary>
        /// Paints in a fixed order: header, then splitter, then form area. Later parts draw over
        /// earlier ones where they overlap.
        /// </summary>
        internal override void Paint(Graphics dc)
        {
            if (fHeaderPart != null)
                fHeaderPart.Paint(dc);
            if (fSplitterPart != null)
                fSplitterPart.Paint(dc);
            if (fFormAreaPart != null)
                fFormAreaPart.Paint(dc);
        }
    }
    #endregion


    #region ObdelixPanePartBackButton class

    /// <summary>
    /// Navigation button that runs the owner's select-back action.
    /// </summary>
    internal class ObdelixPanePartBackButton: ObdelixPanePartButton
    {
        public ObdelixPanePartBackButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fEnableDrag  = false;
            fPaneButton  = ObdelixTaskPaneButton.Back;
            OnClick   += new EventHandler(Owner.DoActionSelectBack);
        }

        /// <summary>
        /// Disabled whenever the owner reports that scrolling backward (EnableScroll(false)) is not
        /// possible.
        /// </summary>
        protected override bool Disabled()
        {
            return !Owner.EnableScroll(false);
        }
    }
    #endregion
    
    #region ObdelixPanePartNextButton class

    /// <summary>
    /// Navigation button that runs the owner's select-next action.
    /// </summary>
    internal class ObdelixPanePartNextButton: ObdelixPanePartButton
    {
        public ObdelixPanePartNextButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();
        
            fEnableDrag  = false;
            fPaneButton  = ObdelixTaskPaneButton.Next;
            OnClick += new EventHandler(Owner.DoActionSelectNext);
        }

        /// <summary>
        /// Disabled whenever the owner reports that scrolling forward (EnableScroll(true)) is not
        /// possible.
        /// </summary>
        protected override bool Disabled()
        {
            return !Owner.EnableScroll(true);
        }
    }
    #endregion

    #region ObdelixPanePartSeparator class

    /// <summary>
    /// Fixed-size divider drawn as two adjacent 1-pixel lines, one dark and one light.
    /// </summary>
    internal class ObdelixPanePartSeparator: ObdelixPanePart
    {

        public ObdelixPanePartSeparator(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fFloating   = false;

            // The default size is 2 pixels wide, one pixel per line, and 4 pixels shorter than the
            // header height.
            fDefaultHeight = Owner.HeaderHeight - 4;
            fDefaultWidth  = 2;
        }

        /// <summary>
        /// The dark line uses the item border colour and the light line is white. In the
        /// Office2010_Black theme the light line takes the button border colour instead. The
        /// tpsDefault preset overrides both with the system dark-dark colour and white. Vertical
        /// layouts draw two horizontal lines at the top; horizontal layouts draw two vertical lines
        /// at the left. The pen is disposed in the finally block even if drawing throws.
        /// </summary>
        internal override void Paint(Graphics dc)
        {
            base.Paint (dc);

            TaskItemColor C  = Owner.fItemColor;
            Pen LP = new Pen(C.Border);
            Color cLight = Color.White;

            try
            {
                if (Owner.ThemeIndex == ThemeColorIndex.Office2010_Black)
                {
                    ButtonColor color = Owner.fBtnColor;
                    cLight = color.Border;
                }

                if (Owner.Preset == ObdelixTaskPanePreset.tpsDefault)
                {
                    LP.Color = System.Drawing.SystemColors.ControlDarkDark;
                    cLight = Color.White;
                }

                switch (Owner.PaneLayout)
                {
                    case ObdelixPaneLayout.plVertical:
                        dc.DrawLine(LP, fBounds.Left+1, fBounds.Top, fBounds.Right-2, fBounds.Top);
                        LP.Color    = cLight;
                        dc.DrawLine(LP, fBounds.Left+1, fBounds.Top+1, fBounds.Right-2, fBounds.Top+1);
                        break;
                
                    case ObdelixPaneLayout.plHorizontal:
                        dc.DrawLine(LP, fBounds.Left, fBounds.Top+1, fBounds.Left, fBounds.Bottom-2);
                        LP.Color    = cLight;
                        dc.DrawLine(LP, fBounds.Left+1, fBounds.Top+1, fBounds.Left+1, fBounds.Bottom-2);
                        break;
                }
            }
            finally
            {
                LP.Dispose();
                LP = null;
            }
        }
    }
    #endregion
    
    #region ObdelixPanePartCloseButton class

    /// <summary>
    /// Header button that runs the owner's close-form action.
    /// </summary>
    internal class ObdelixPanePartCloseButton: ObdelixPanePartButton
    {
        public ObdelixPanePartCloseButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fEnableDrag  = false;
            fPaneButton  = ObdelixTaskPaneButton.Close;
            OnClick   += new EventHandler(Owner.DoActionCloseForm);
        }
    }
    #endregion
    
    #region ObdelixPanePartNavigateButtons class

    /// <summary>
    /// Container that holds the back and next buttons side by side.
    /// </summary>
    internal class ObdelixPanePartNavigateButtons: ObdelixPanePart
    {
        public ObdelixPanePartNavigateButtons(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();
            fBoundsOffsetWidth  = 0;
        }

        /// <summary>
        /// Back is added before Next, numbered 0 and 1.
        /// </summary>
        protected override void CreateParts()
        {
            base.CreateParts();
            AddPart(typeof(ObdelixPanePartBackButton),  0);
            AddPart(typeof(ObdelixPanePartNextButton), 1);
        }
    }
    #endregion
    
    #region ObdelixPanePartMenuButton class

    /// <summary>
    /// Header button that opens the owner's menu.
    /// </summary>
    internal class ObdelixPanePartMenuButton: ObdelixPanePartButton
    {
        public ObdelixPanePartMenuButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();
            fPaneButton = ObdelixTaskPaneButton.Menu;
            OnClick += new EventHandler(Owner.DoActionMenuOpen);
        }
    }
    #endregion
    
    #region ObdelixPanePartMinimizeButton class

    /// <summary>
    /// Header button that runs the owner's minimize action, with a glyph that depends on the
    /// layout.
    /// </summary>
    internal class ObdelixPanePartMinimizeButton: ObdelixPanePartButton
    {
        public ObdelixPanePartMinimizeButton(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fEnableDrag  = false;
            fPaneButton  = ObdelixTaskPaneButton.Minimize;

            // When the pane is minimized, the button becomes a square 5 pixels smaller than the
            // header height.
            if (Owner.IsMinimizedState())
            {
                fDefaultWidth  = Owner.HeaderHeight - 5;
                fDefaultHeight = Owner.HeaderHeight - 5;
            }
            OnClick += new EventHandler(Owner.DoActionMinimize);
        }

        /// <summary>
        /// The glyph index is the Minimize button value plus a per-layout offset, and the offsets
        /// differ between the minimized and normal states. For example, minimized with a Top layout
        /// passes Minimize+3, while not minimized with Top passes Minimize+2. Layouts not listed
        /// use the plain Minimize value.
        /// </summary>
        internal override void Paint(Graphics dc)
        {
            int Offset = (int) fPaneButton;

            if (Owner.IsMinimizedState())
                switch (Owner.FormLayout)
                {
                    case OBDELIXWindowLayout.Left:
                        ++Offset;
                        break;
                
                    case OBDELIXWindowLayout.Top:
                        Offset += 3;
                        break;
                    
                    case OBDELIXWindowLayout.Bottom:
                        Offset += 2;
                        break;
                }
            else 
                switch (Owner.FormLayout)
                {
                    case OBDELIXWindowLayout.Right:
                        ++Offset;
                        break;

                    case OBDELIXWindowLayout.Top:
                        Offset += 2;
                        break;

                    case OBDELIXWindowLayout.Bottom:
                        Offset += 3;
                        break;
                }

            Owner.DrawPaneButton(dc, fBounds, Owner.Preset, Offset, State, DockStyle.Fill);
        }
    }
    #endregion

    #region ObdelixPanePartCaption class

    /// <summary>
    /// Part that only draws the owner's task caption.
    /// </summary>
    internal class ObdelixPanePartCaption: ObdelixPanePart
    {
        public ObdelixPanePartCaption(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fBoundsOffsetWidth = 0;
            fDefaultWidth      = 0;
            fFloating          = true;
        }

        internal override void Paint(Graphics dc)
        {
            base.Paint (dc);
            Rectangle R;

            // Text is drawn only when the bounds are wider than twice the bounds offset. The
            // rectangle's X moves right by that offset.
            if (Bounds.Width - fBoundsOffsetWidth*2 > 0)
            {
                R = Bounds;
                R.X = R.Left + fBoundsOffsetWidth;
                Owner.DrawPaneText(dc, R, Owner.TaskCaption, fState);
            }
        }
    }
    #endregion

    #region ObdelixPanePartMenuAndCaption class

    /// <summary>
    /// One button that shows both the caption and a right-docked menu glyph; clicking it opens the
    /// menu.
    /// </summary>
    internal class ObdelixPanePartMenuAndCaption: ObdelixPanePartButton
    {
        public ObdelixPanePartMenuAndCaption(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fBoundsOffsetWidth = 2;
            fFloating          = true;
            fPaneButton        = ObdelixTaskPaneButton.Menu;
            OnClick           += new EventHandler(Owner.DoActionMenuOpen);
        }

        /// <summary>
        /// The button is drawn over the full bounds with its glyph docked right. The caption then
        /// gets what remains. For example, with width 100, DefaultWidth 16, interval 2 and offset
        /// 2, the check is 100-16-2-4 = 78 &gt; 0, and the text rectangle starts 2 pixels in with
        /// width 100-20 = 80.
        /// </summary>
        internal override void Paint(Graphics dc)
        {
            Rectangle Bounds;

            Owner.DrawPaneButton(dc, this.Bounds, Owner.Preset, (int) fPaneButton, State, DockStyle.Right);
            if (this.Bounds.Width - DefaultWidth - fIntervalOffset - fBoundsOffsetWidth*2 > 0)
            {
                Bounds = this.Bounds;
                Bounds.X     += fBoundsOffsetWidth;
                Bounds.Width -= DefaultWidth + fIntervalOffset + fBoundsOffsetWidth;
                Owner.DrawPaneText(dc, Bounds, Owner.TaskCaption, fState);
            }
        }
    }
    #endregion

    #region ObdelixPanePartMenuAndCaptionEx class

    /// <summary>
    /// Header strip that holds an optional icon, the caption and an optional menu button. It acts
    /// as one clickable part that opens the menu.
    /// </summary>
    internal class ObdelixPanePartMenuAndCaptionEx: ObdelixPanePart
    {
        public ObdelixPanePartMenuAndCaptionEx(ObdelixContainerPane AOwner, ObdelixPanePart AParent, int APriority) :
            base(AOwner, AParent, APriority)
        {
        }

        internal override void Initialize()
        {
            base.Initialize();

            fIntervalOffset    = 0;
            fBoundsOffsetWidth = 0;
            fFloating          = true;

            OnClick += new EventHandler(Owner.DoActionMenuOpen);
        }

        internal override void Paint(Graphics dc)
        {
            // The owner draws the strip's button background with index -1 and no docking; the
            // children are painted on top by the base call.
            Owner.DrawPaneButton(dc, Bounds, Owner.Preset, -1, State, DockStyle.None);
            base.Paint (dc);
        }

        /// <summary>
        /// The icon place is added only when the owner enables an icon for index -1, and the menu
        /// button only when navigation is enabled. The caption is always added.
        /// </summary>
        protected override void CreateParts()
        {
            base.CreateParts();

            if (Owner.EnableIcon(-1))
                AddPart(typeof(ObdelixPanePartIconPlace), 0);

            AddPart(typeof(ObdelixPanePartCaption), 1);

            if (Owner.EnableNavigation())
                AddPart(typeof(ObdelixPanePartMenuButton), 2);
        }

        /// <summary>
        /// State changes are accepted only while the part is not disposed and navigation is
        /// enabled. Without navigation the strip keeps the state it already holds.
        /// </summary>
        internal override ObdelixTaskPaneButtonState State
        {
            get { return base.State; }
            set
            {
                if (!Disposed)
                    if (Owner.EnableNavigation())
                        base.State = value;
            }
        }

        /// <summary>
        /// Claims every point inside its bounds for itself and never returns a child. Clicks
        /// anywhere on the strip, including on the icon, caption or menu button, therefore go to
        /// this part's menu-open handler.
        /// </summary>
        internal override ObdelixPanePart FindPart(Point ACursorPos)
        {
            ObdelixPanePart Result = null;

            if (fBounds.Contains(ACursorPos))
                Result = this;
            return Result;
        }
    }
    #endregion

    #region ObdelixMSOTheme class
    /// <summary>
    /// Message-only native window that reports the host's colour theme and forwards theme-change
    /// notifications to an ObdelixTheme.
    /// </summary>
    internal class ObdelixMSOTheme : NativeWindow
    {
        private ObdelixTheme fObdelixTheme = null;
        private OBDELIXHostVersion fAppVersion = OBDELIXHostVersion.vUnknown;

        /// <summary>
        /// Creates a zero-width window, with no visible style, parented to the desktop window. It
        /// exists to receive messages in WndProc.
        /// </summary>
        public ObdelixMSOTheme(ObdelixTheme AObdelixTheme, OBDELIXHostVersion AAppVersion)
        {
            fObdelixTheme = AObdelixTheme;
            fAppVersion = AAppVersion;
            CreateParams cp = new CreateParams();
            cp.Parent = WindowsAPI.GetDesktopWindow();
            cp.Width  = 0;
            cp.Caption = "";
            CreateHandle(cp);
        }

        /// <summary>
        /// Reads the integer "Theme" value from a per-version key under the current user's
        /// Software\Microsoft\Office branch. Only v2007 and v2010 open a key; other versions keep
        /// id 0. The key is closed in the finally block.
        /// </summary>
        private ThemeColorIndex GetThemeIndex()
        {
            Microsoft.Win32.RegistryKey hReg = null;
            int id = 0;
            try
            {
                switch (fAppVersion)
                {
                    case OBDELIXHostVersion.v2007:
                        hReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Microsoft").CreateSubKey("Office").CreateSubKey("12.0").CreateSubKey("Common");
                        break;
                    case OBDELIXHostVersion.v2010:
                        hReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Microsoft").CreateSubKey("Office").CreateSubKey("14.0").CreateSubKey("Common");
                        break;
                }
                if (hReg != null)
                    id = (int)hReg.GetValue("Theme", 0);
            }
            finally
            {
                if (hReg != null)
                    hReg.Close();
            }

            // Blue is the fallback. For v2007, id 2 gives silver and id 3 gives black. For v2010
            // the fallback becomes silver, id 1 gives blue and id 3 gives black. For example,
            // v2010 with no stored value reads 0 and returns Office2010_Silver.
            ThemeColorIndex result = ThemeColorIndex.Office2007_Blue;

            switch (fAppVersion)
            {
                case OBDELIXHostVersion.v2007:
                    switch (id)
                    {
                        case 2:
                            result = ThemeColorIndex.Office2007_Silver;
                            break;
                        case 3:
                            result = ThemeColorIndex.Office2007_Black;
                            break;
                    }
                    break;
                case OBDELIXHostVersion.v2010:
                    result = ThemeColorIndex.Office2010_Silver;
                    switch (id)
                    {
                        case 1:
                            result = ThemeColorIndex.Office2010_Blue;
                            break;
                        case 2:
                            result = ThemeColorIndex.Office2010_Silver;
                            break;
                        case 3:
                            result = ThemeColorIndex.Office2010_Black;
                            break;
                    }
                    break;
            }

            return result;
        }

        /// <summary>
        /// Each read goes back to the registry, so the value follows changes made after
        /// construction.
        /// </summary>
        internal ThemeColorIndex ThemeIndex
        {
            get { return this.GetThemeIndex(); }
        }

        /// <summary>
        /// The base handler runs first. Then, on the broadcast-change message with WParam 72, or on
        /// message 794 or 21, the theme object is told that the theme changed and is repainted if
        /// visible. Nothing is done while no theme object was supplied.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            base.WndProc (ref m);

            if (m.Msg == (int)SubclassMessages.msgMSOBroadcastChange)
            {
                if ((int)m.WParam == 72)
                    if (fObdelixTheme != null)
                    {
                        fObdelixTheme.DoThemeChanged();
                        if (fObdelixTheme.Visible)
                            fObdelixTheme.Invalidate();
                    }
            }
            else
                if ((m.Msg == 794) ||
                    (m.Msg == 21))
                    if (fObdelixTheme != null)
                    {
                        fObdelixTheme.DoThemeChanged();
                        if (fObdelixTheme.Visible)
                            fObdelixTheme.Invalidate();
                    }
        }
    }
    #endregion
}
