/*
 * Describes one kind of Word task pane: the pane class name, where it is docked, and its header,
 * splitter, border, theme and drag-and-drop settings. It keeps a cache of the pane instances
 * created for each Word host window and reaches its manager through the parent collection that set
 * its collection reference. New panes are created by reflection from the manager's calling
 * assembly. Instances are found by the active Word window or by host handle, and they are hidden
 * or deleted by visibility or by host handle. When drag-and-drop is allowed, the position is saved
 * to the registry under a key built from the type name and the item's index in its collection.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;
using ObroVik.Extensions;
using Win32 = Microsoft.Win32;

namespace ObroVik.WD
{
     [DesignerAttribute("ObroVik.WD.Design.OBDELIXWordTaskPanesItemDesigner, ObroVik.WD.2005.Design")]
     [ToolboxItemAttribute(false)]
     [DesignTimeVisibleAttribute(false)]
     [ToolboxBitmap(typeof(OBDELIXWordTaskPanesCollectionItem), "OBDELIXWordTaskPanesCollectionItem.bmp")]
     [ComVisible(false)]
     public sealed class OBDELIXWordTaskPanesCollectionItem : Component
     {
          /// <summary>
          /// Ensures that Dispose(bool) releases the collection and the instance caches only once.
          /// </summary>
          private bool disposed              = false;
          /// <summary>
          /// When this is false, a Hidden default region state becomes Minimized, and the value is
          /// also passed on as SplitterButton.
          /// </summary>
          private bool isHiddenStateAllowed  = true;
          private OBDELIXRegionState defaultRegionState 
                                             = OBDELIXRegionState.Normal;
          private bool restoreFromMinimizedState 
                                             = false;
          private bool isDragDropAllowed     = false;
          private bool useOfficeThemeForBackground 
                                             = false;
          private OBDELIXRegionBorderStyle _regionBorder = OBDELIXRegionBorderStyle.FixedSingle;
          /// <summary>
          /// Holds the pane instances created by this item. It is created in the constructor and
          /// set to null on dispose, and every find, hide and delete method walks it.
          /// </summary>
          internal OBDELIXWordCachedTaskPanesCollection taskPaneInstances = null;
          /// <summary>
          /// Holds drop position flags. While drag-and-drop is allowed, the flag for the current
          /// Position is OR'ed in.
          /// </summary>
          private OBDELIXWordAllowedDropPositions allowedDropPositions = OBDELIXWordAllowedDropPositions.Unknown;
          /// <summary>
          /// Set by the parent collection when this item is inserted and cleared by
          /// ReleaseCollection. FormsManager is null while this field is null.
          /// </summary>
          private OBDELIXWordTaskPanesCollection collection = null;
          /// <summary>
          /// A wrapper over the cache's Instances, returned to callers by the TaskPaneInstances
          /// property.
          /// </summary>
          private OBDELIXWordTaskPaneInstancesCollection taskPaneInstancesCollection = null;

          #region Constructor section.

          public OBDELIXWordTaskPanesCollectionItem()
          {
               CreateTaskPaneInstances();
          }
          /// <summary>
          /// When a container is given, this item is added to it before the caches are created.
          /// </summary>
          public OBDELIXWordTaskPanesCollectionItem(IContainer container)
          {
               if (container != null)
               {
                    container.Add(this);
               }
               CreateTaskPaneInstances();
          }
          #endregion

          #region Dispose section.

          /// <summary>
          /// The item leaves its parent list first, which is what the collection's Clear loop
          /// depends on. The pane caches are disposed after that, and the base component is
          /// disposed last.
          /// </summary>
          protected override void Dispose(bool disposing)
          {
               if (!this.disposed)
               {
                    this.disposed = true;
                    ReleaseCollection();
                    DisposeTaskPaneInstances();
                    base.Dispose(disposing);
               }
          }

          internal void ReleaseCollection()
          {
               if (this.collection != null)
               {
                    // Remove deletes all of this item's forms and then drops it from the list. The
                    // field is cleared in either case.
                    this.collection.Remove(this);
               }
               this.collection = null;
          }
          private void CreateTaskPaneInstances()
          {
               this.taskPaneInstances = new OBDELIXWordCachedTaskPanesCollection();
               // The wrapper is built from the cache's Instances, so the cache has to exist first.
               this.taskPaneInstancesCollection = new OBDELIXWordTaskPaneInstancesCollection(this.taskPaneInstances.Instances);
          }
          private void DisposeTaskPaneInstances()
          {
               if (this.taskPaneInstances != null)
               {
                    this.taskPaneInstances.Dispose();
                    this.taskPaneInstances = null;
               }
               if (this.taskPaneInstancesCollection != null)
               {
                    this.taskPaneInstancesCollection.Dispose();
                    this.taskPaneInstancesCollection = null;
               }
          }

          #endregion

          #region Methods section.

          [DescriptionAttribute("Creates an instance of the OBDELIXWordTaskPane or finds existing an instance and shows it.")]
          [BrowsableAttribute(false)]
          public void ShowTaskPane()
          {
               // Builds the Word context for the manager, and the using block disposes it. If a
               // pane already exists for that host window, its hidden-by-developer mark is cleared
               // before DoShowForm is called. Any exception goes to ExceptionManager and is not
               // rethrown.
               Log.AddMessage("ShowTaskPane");
               try 
               {
                    using (WordContextArgs ContextArguments = new WordContextArgs(FormsManager))
                    {
                         OBDELIXWordTaskPane Form = FindForm(ContextArguments.HostHandle);
                         if (Form != null)
                         {
                              Form.MarkHiddenByDeveloper(false);
                         }
                         FormsManager.DoShowForm(this, ContextArguments);
                    }
               }
               catch(Exception ex) 
               { 
                    ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
               }
          }

          #endregion

          #region Properties section.
          [DescriptionAttribute("Returns the OBDELIXWordTaskPanesCollection which is the parent of the OBDELIXWordTaskPanesCollectionItem.")]
          [BrowsableAttribute(false)]
          public OBDELIXWordTaskPanesCollection Collection
          {
               get{return collection;}
          }
          [BrowsableAttribute(false)]
          [DescriptionAttribute("Returns the collection of created TaskPane instances.")]
          public OBDELIXWordTaskPaneInstancesCollection TaskPaneInstances
          {
               get
               {
                    return this.taskPaneInstancesCollection;
               }
          }

          [BrowsableAttribute(false)]
          [DescriptionAttribute("Returns the current OBDELIXWordTaskPane instance which is currently shown (or hidden).")]
          public OBDELIXWordTaskPane CurrentTaskPaneInstance
          {
               get
               {
                    // Asks Windows first for the active window of the Word window class.
                    IntPtr CurrentWordWindowHandle = WindowsAPI.GetActiveWindow(Globals.WordWindowClassName);
                    if (CurrentWordWindowHandle == IntPtr.Zero)
                    {
                         // If that lookup returns zero, the handle is instead looked up among the
                         // desktop's windows by the caption of Word's active window and the Word
                         // window class. The window wrapper is disposed in the finally block.
                         WindowWrapper wrapperCurrentWordWindow = FormsManager.WordApplication.GetActiveWindow();				
                         try
                         {
                              if (wrapperCurrentWordWindow != null)
                              {
                                   CurrentWordWindowHandle 
                                        = Utils.FindMainWindowInProcess(WindowsAPI.GetDesktopWindow(), wrapperCurrentWordWindow.Caption, 
                                        Globals.WordWindowClassName, false);
                              }
                         }
                         finally
                         {
                              if (wrapperCurrentWordWindow != null)
                              { 
                                   wrapperCurrentWordWindow.Dispose();
                              }
                         }
                    }
                    foreach(OBDELIXWordTaskPane TP in this.taskPaneInstances)
                    {
                         // A pane matches when the handle is its own handle or the Word window
                         // handle it has recorded. The first match is returned, and null is
                         // returned when nothing matches.
                         if (CurrentWordWindowHandle == TP.Handle || CurrentWordWindowHandle == TP.CurrentWordWindowHandle)
                         {
                              return TP;
                         }
                    }
                    return null;
               }
          }

          /// <summary>
          /// Unlike CurrentTaskPaneInstance, this has no caption fallback. Visible matches panes
          /// that are visible, Active matches panes that are both visible and active, and any other
          /// state returns null.
          /// </summary>
          internal OBDELIXWordTaskPane GetCurrentTaskPaneInstance(EmbeddedFormStates EmbeddedFormState)
          {
               IntPtr CurrentWordWindowHandle = WindowsAPI.GetActiveWindow(Globals.WordWindowClassName);
               foreach(OBDELIXWordTaskPane Form in taskPaneInstances)
               {
                    if ((EmbeddedFormState == EmbeddedFormStates.Visible && Form.Visible) || (EmbeddedFormState == EmbeddedFormStates.Active && Form.Visible && Form.Active))
                    {
                         if (CurrentWordWindowHandle == Form.Handle || CurrentWordWindowHandle == Form.CurrentWordWindowHandle)
                         {
                              return Form;
                         }
                    }
               }
               return null;
          }

          private OBDELIXWordTaskPanePosition position = OBDELIXWordTaskPanePosition.Unknown;
          [DefaultValueAttribute(OBDELIXWordTaskPanePosition.Unknown)]
          [DescriptionAttribute("Specifies the position the instance of the OBDELIXWordTaskPane specified in the TaskPaneClassName property will be embedded into.")]
          [BrowsableAttribute(true)]
          public OBDELIXWordTaskPanePosition Position
          {
               get{return position;}
               set
               {
                    // Only a changed value has any effect. The new position is added to the
                    // allowed drop positions. At run time with a manager, visible panes are
                    // re-shown so they move to the new place, and the position is saved only once
                    // the add-in has been initialized.
                    if (position != value)
                    {
                         position = value;
                         AddCurrentPositionToAllowedDropPositions();
                         if (!DesignMode)
                         {
                              if (this.FormsManager != null)
                              {
                                   this.FormsHideShow();
                                   if (this.FormsManager != null && this.FormsManager.WasAddinInitialize)
                                   {
                                        // LoadPositionFromRegistry assigns through this setter, so
                                        // loading a value that differs also re-shows the panes and
                                        // writes the value back.
                                        this.SavePositionToRegistry();
                                   }
                              }
                         }
                    }
               }
          }

          private bool alwaysShowHeader = false;
          [BrowsableAttribute(true)]
          [DescriptionAttribute("If False and an only instance of an OBDELIXWordTaskPane is shown in Position, the header isn't shown.")]
          [DefaultValueAttribute(false)]
          public bool AlwaysShowHeader
          {
               get{return alwaysShowHeader;}
               set
               {   
                    if (alwaysShowHeader != value)
                    {
                         alwaysShowHeader = value;
                         // While drag-and-drop is allowed, a change to false is turned back into
                         // true. For example, setting false on a drag-and-drop item leaves the
                         // header shown.
                         if (IsDragDropAllowed) alwaysShowHeader = true;
                    }
               }
          }

          private bool closeButtonOnHeader = false;
          [BrowsableAttribute(true)]
          [DescriptionAttribute("If true, the close button will be displayed for every instance of OBDELIXWordTaskPane which class name is specified in the TaskPaneClassName property. When the user clicks the button, the corresponding OBDELIXWordTaskPane fires the OBDELIXCloseButtonClick event.")]
          [DefaultValueAttribute(false)]
          public bool CloseButton
          {
               get{return closeButtonOnHeader;}
               set
               {   
                    if (closeButtonOnHeader != value)
                    {
                         // The value is copied into CloseButton by SetAppWindowProperty.
                         closeButtonOnHeader = value;
                    }
               }
          }

          [BrowsableAttribute(true)]
          [DefaultValueAttribute(true)]
          [DescriptionAttribute("If false, the hidden state will be unavailable through the user interface for the region showing an instance of OBDELIXPowerPointTaskPane whose class name is specified in the TaskPaneClassName property.")]
          public bool IsHiddenStateAllowed
          {
               get{return isHiddenStateAllowed;}
               set
               {
                    if (isHiddenStateAllowed != value)
                    {
                         isHiddenStateAllowed = value;
                         // Turning off the hidden state also turns a Hidden default region state
                         // into Minimized.
                         if (!isHiddenStateAllowed && defaultRegionState ==
                              OBDELIXRegionState.Hidden) defaultRegionState = OBDELIXRegionState.Minimized;
                    }
               }
          }

          private string taskPaneClassName = "";
          [Editor("ObroVik.WD.Design.OBDELIXWdProgIdEditor, ObroVik.WD.2005.Design", typeof(UITypeEditor))]
          [TypeConverterAttribute("ObroVik.WD.Design.OBDELIXForCheckingPurposesConverter, ObroVik.WD.2005.Design")]
          [DescriptionAttribute("Returns or sets the class name of an OBDELIXWordTaskPane instances of which will be created and shown by the OBDELIXWordTaskPanesCollectionItem.")]
          [DefaultValueAttribute("")]
          [BrowsableAttribute(true)]
          public string TaskPaneClassName
          {
               get
               {
                    return taskPaneClassName;
               }
               set
               {
                    // The rest runs only when the helper reports that the names differ.
                    if (!Globals.CompareOBDELIXStrings(taskPaneClassName, value))
                    {
                         Log.AddMessage("OBDELIXWordTaskPanesCollectionItem.SetFormClassName");
                         taskPaneClassName = value;
                         if (!DesignMode)
                         {
                              // At run time, changing the class name discards every cached
                              // instance, so later panes are created from the new name.
                              DeleteAllForms();
                         }
                    }
               }
          }

          private bool enabled = true;
          [BrowsableAttribute(true)]
          [DescriptionAttribute("If false, no OBDELIXWordTaskPane instances will be created and shown.")]
          [DefaultValueAttribute(true)]
          public bool Enabled
          {
               get
               {
                    return enabled;
               }
               set
               {
                    if (enabled != value)
                    { 
                         Log.AddMessage("OBDELIXWordTaskPanesCollectionItem.SetEnabled");
                         enabled = value;
                         if (!DesignMode)
                         {
                              // At run time, changing Enabled also discards every cached instance.
                              DeleteAllForms();
                         }
                    }
               }
          }

          private OBDELIXWordSplitter splitter = OBDELIXWordSplitter.Standard;
          [BrowsableAttribute(true)]
          [DescriptionAttribute("Specifies the splitter. If this property is set to None, the corresponding OBDELIXWordTaskPane can be resized programmatically.")]
          [DefaultValueAttribute(OBDELIXWordSplitter.Standard)]
          public OBDELIXWordSplitter Splitter
          {
               get
               {
                    return splitter;
               }
               set
               {
                    // There is no change check, so every assignment is logged. The value is sent
                    // as an int through SetAppWindowProperty.
                    Log.AddMessage("OBDELIXWordTaskPanesCollectionItem.SetSplitter");
                    splitter = value;
               }
          }

          [DefaultValueAttribute(OBDELIXRegionState.Normal)]
          [BrowsableAttribute(true)]
          public OBDELIXRegionState DefaultRegionState
          {
               get
               {
                    return defaultRegionState;
               }
               set
               {
                    if (value != defaultRegionState)
                    {
                         defaultRegionState = value;
                         // For example, with the hidden state not allowed, setting Hidden stores
                         // Minimized, and the next check then makes the header always shown.
                         if (!isHiddenStateAllowed && defaultRegionState == OBDELIXRegionState.Hidden)
                         {
                              defaultRegionState = OBDELIXRegionState.Minimized;
                         }
                         if (defaultRegionState == OBDELIXRegionState.Minimized)
                         {
                              // This goes through the AlwaysShowHeader setter, which assigns only
                              // when the value differs.
                              this.AlwaysShowHeader = true;
                         }
                    }
               }
          }

          private string tag = string.Empty;
          [DefaultValueAttribute("")]
          [DescriptionAttribute("Returns or sets a string value that can be used to store data associated with the OBDELIXWordTaskPanesCollectionItem.")]
          [BrowsableAttribute(true)]
          public string Tag
          {
               get
               {
                    return tag;
               }
               set
               {
                    // Only stored here and not read anywhere else in this class.
                    tag = value;
               }
          }

          [DescriptionAttribute("Returns or sets a Boolean value specifying the display of the pane created by the current OBDELIXWordTaskPanesCollectionItem when the region is reduced to the size of the form caption (i.e. when it is in the minimized state) and the user clicks on the form caption. If the value is true, the region will be restored to the normal state. If the value is false, the form will pop-up overlaying the adjoining part of the Word window, in which the form is embedded.")]
          [BrowsableAttribute(true)]
          [DefaultValueAttribute(false)]
          public bool RestoreFromMinimizedState
          {
               set
               {
                    if (restoreFromMinimizedState != value)
                    {
                         Log.AddMessage("SetExpandFromMinimizedState");
                         restoreFromMinimizedState = value;
                    }
               }
               get
               {
                    return restoreFromMinimizedState;
               }
          }

          [DescriptionAttribute("Returns or sets a Boolean value specifying if the user can drag-and-drop forms created by the current OBDELIXWordTaskPanesCollectionItem to the regions specified by the AllowedDropRegions property of the same OBDELIXWordTaskPanesCollectionItem.")]
          [BrowsableAttribute(true)]
          [DefaultValueAttribute(false)]
          public bool IsDragDropAllowed
          {
               get{return isDragDropAllowed;}
               set
               {
                    // There is no change check. Setting true writes the header field directly,
                    // bypassing its setter, and adds the current position. Setting false leaves
                    // both the header setting and the positions as they were.
                    isDragDropAllowed = value;
                    if (isDragDropAllowed)
                    {
                         alwaysShowHeader = true;
                         AddCurrentPositionToAllowedDropPositions();
                    }
               }
          }

          [BrowsableAttribute(true)]
          [DescriptionAttribute("If set to true, the color of the current Office theme is used to paint the background of OBDELIXWordTaskPane. Otherwise, the color set at design-time is used.")]
          [DefaultValueAttribute(false)]
          public bool UseOfficeThemeForBackground
          {
               get
               {
                    return useOfficeThemeForBackground;
               }
               set
               {
                    if (useOfficeThemeForBackground != value)
                    {
                         useOfficeThemeForBackground = value;
                         // Applies the change to every existing pane right away. A pane gets the
                         // theme colour from GetBackColor, or its oldBackColor when the theme is
                         // turned off.
                         foreach (OBDELIXWordTaskPane TaskPane in taskPaneInstances)
                         {
                              if (TaskPane != null)
                              {
                                   if (useOfficeThemeForBackground) TaskPane.BackColor = TaskPane.GetBackColor();
                                   else TaskPane.BackColor = TaskPane.oldBackColor;
                              }
                         }
                    }
               }
          }

          [BrowsableAttribute(true)]
          [DescriptionAttribute("Determines whether to show a frame arround the region or not to show.")]
          [DefaultValueAttribute(OBDELIXRegionBorderStyle.FixedSingle)]
          public OBDELIXRegionBorderStyle RegionBorder
          {
               get { return _regionBorder; }
               set { _regionBorder = value; }
          }

          internal void AddCurrentPositionToAllowedDropPositions()
          {
               if (IsDragDropAllowed)
               {
                    // OR-ing the same flag again changes nothing, so repeated calls are harmless.
                    // Nothing is added while drag-and-drop is off.
                    allowedDropPositions |= OBDELIXWordTaskPanesManager.ConvertPositionToAllowedDropPosition(Position);
               }
          }
          [Editor("ObroVik.WD.Design.OBDELIXWordAllowedDropPositionsEditor, ObroVik.WD.2005.Design", typeof(UITypeEditor))]
          [TypeConverterAttribute("ObroVik.WD.Design.OBDELIXWordAllowedDropPositionsConvertor, ObroVik.WD.2005.Design")]
          [DescriptionAttribute("Returns or sets a value (or a combination of values) of the OBDELIXWordAllowedDropPositions type, specifying the regions to which and from which the user can drag-and-drop the forms created by the current OBDELIXWordTaskPanesCollectionItem.")]
          [DefaultValueAttribute(OBDELIXWordAllowedDropPositions.Unknown)]
          [BrowsableAttribute(true)]
          public OBDELIXWordAllowedDropPositions AllowedDropPositions
          {
               get
               {
                    return allowedDropPositions;
               }
               set
               {
                    if (allowedDropPositions != value)
                    {
                         Log.AddMessage("OBDELIXWordTaskPaneCollectionItem.SetAllowedDropRegions");
                         // A value that was set explicitly still gets the current Position's flag
                         // added. For example, a value without it comes back with it when
                         // drag-and-drop is on.
                         allowedDropPositions = value;
                         AddCurrentPositionToAllowedDropPositions();
                    }
               }
          }

          #endregion

          #region Dragging section.

          /// <summary>
          /// Opens or creates a subkey named after the type name plus this item's index in its
          /// collection. For example, the third item uses "OBDELIXWordTaskPanesCollectionItem2", so
          /// reordering items changes which key is used. The caller closes the key, and null is
          /// returned when the manager has no key.
          /// </summary>
          internal Win32.RegistryKey ItemRegistryKey()
          {
               Win32.RegistryKey RegKey = FormsManager.ObdelixLocalRegistryKey();
               if (RegKey != null)
               {
                    return RegKey.CreateSubKey(this.GetType().Name + Collection.IndexOf(this).ToString());
               }
               else return null;
          }

          internal void LoadPositionFromRegistry()
          {
               if (IsDragDropAllowed)
               {
                    Win32.RegistryKey ItemRegistryKey = this.ItemRegistryKey();
                    if (ItemRegistryKey != null)
                    {
                         try
                         {
                              // Reads the stored int and falls back to the current position, then
                              // casts it back to the enum. Assigning it through Position re-shows
                              // the panes and saves again.
                              this.Position = (OBDELIXWordTaskPanePosition)ItemRegistryKey.GetValue("Position", (int)this.Position);
                         }
                         finally
                         {
                              if (ItemRegistryKey != null)
                              {
                                   ItemRegistryKey.Close();
                              }
                         }
                    }
               }
          }

          internal void SavePositionToRegistry()
          {
               if (IsDragDropAllowed)
               {
                    Win32.RegistryKey ItemRegistryKey = this.ItemRegistryKey();
                    if (ItemRegistryKey != null)
                    {
                         try
                         {
                              // The position is stored as an int, which LoadPositionFromRegistry
                              // reads back.
                              ItemRegistryKey.SetValue("Position", (int)this.Position);
                         }
                         finally
                         {
                              if (ItemRegistryKey != null)
                              {
                                   ItemRegistryKey.Close();
                              }
                         }
                    }
               }
          }

          #endregion

          #region Internal methods section.

          internal string AssemblyTaskPaneClassName
          {
               get
               {
                    // Returns "unknown" when there is no collection, no owner or no calling
                    // assembly.
                    if (Collection == null) return "unknown";
                    if (Collection.Owner == null) return "unknown";
                    if (Collection.Owner.CallingAssembly == null) return "unknown";
                    // A name with a dot after its first character is used as it is. Otherwise the
                    // calling assembly's simple name is added in front, so "Pane1" in assembly
                    // "AddIn" becomes "AddIn.Pane1".
                    return ((this.TaskPaneClassName.IndexOf(".") > 0) ? this.TaskPaneClassName : Collection.Owner.CallingAssembly.GetName().Name 
                         + "." + this.TaskPaneClassName);
               }
          }

          internal void SetAppWindowProperty(WordContextArgs ContextArguments, ref AppWindowProperty appWindowProperty)
          {
               ObdelixItemType ItemType = FormsManager.GetObdelixItemType(this);
               // When the manager reports an item type that is not positive, the struct is left
               // untouched.
               if ((int)ItemType > 0)
               {
                    appWindowProperty.HostHandle = ContextArguments.HostHandle;
                    appWindowProperty.ItemType = (int)ItemType;
                    appWindowProperty.WindowHandle = Utils.GetAppWindowHandle((int)this.FormsManager.WordVersion,  ItemType, ContextArguments.HostHandle);
                    // Offset and ContainerType are always sent as 0.
                    appWindowProperty.Offset = 0;
                    appWindowProperty.Layout = (int)this.FormsManager.GetObdelixLayout(this, (ObdelixItemType)appWindowProperty.ItemType);
                    appWindowProperty.ContainerType = 0;
                    appWindowProperty.HostVersion = (int)this.FormsManager.WordVersion;
                    appWindowProperty.Splitter = (int)Splitter;
                    appWindowProperty.AlwaysShowHeader = AlwaysShowHeader;
                    appWindowProperty.CloseButton = CloseButton;
                    appWindowProperty.SplitterButton = isHiddenStateAllowed;
                    // Converted to the internal border enum by its numeric value.
                    appWindowProperty.RegionBorder = (OBDELIXInternalRegionBorderStyle)RegionBorder;
               }
          }

          internal void DeleteAllForms()
          {
               try
               {
                    // After RemoveAt, i is stepped back so the element that shifted into slot i
                    // gets checked. Null entries are skipped and stay in the cache, and errors are
                    // logged instead of thrown.
                    for (int i = 0; i < taskPaneInstances.Count; i++)
                    {
                         if (taskPaneInstances[i] != null)
                         {
                              taskPaneInstances.RemoveAt(i);
                              i--;
                         }
                    }
               }
               catch (Exception ex)
               {
                    ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
               }
          }

          internal void SetCollection(OBDELIXWordTaskPanesCollection collection)
          {
               this.collection = collection;
          }

          internal OBDELIXWordTaskPane FindForm(IntPtr HostHandle)
          {
               // Returns the first cached pane for the host window, or null if there is none.
               foreach(OBDELIXWordTaskPane formControl in taskPaneInstances)
               {
                    if (formControl.HostHandle == HostHandle)
                    {
                         return formControl;
                    }
               }
               return null;
          }

          private OBDELIXWordTaskPanesManager FormsManager
          {
               get
               {
                    // Null until a collection has set this item's reference.
                    if (collection == null)
                    {
                         return null;
                    }
                    else return collection.Owner;
               }
          }

          internal OBDELIXWordTaskPane CreateTaskPane()
          {
               // Returns null when the manager has no calling assembly or the class name does not
               // resolve to a type.
               if (this.FormsManager.CallingAssembly == null) return null;
               // Assembly.CreateInstance needs a parameterless constructor and a name with
               // matching case.
               object ctlObj = this.FormsManager.CallingAssembly.CreateInstance(this.AssemblyTaskPaneClassName);
               if (ctlObj == null)
               {
                    return null;
               }
               else 
                    if (ctlObj is OBDELIXWordTaskPane)
               {
                    // The pane is cached before Initialize and UpdateColor run, so it stays in the
                    // cache even if either of them throws.
                    this.taskPaneInstances.Add((OBDELIXWordTaskPane)ctlObj); 
                    (ctlObj as OBDELIXWordTaskPane).Initialize(this.FormsManager, this);
                    (ctlObj as OBDELIXForm).UpdateColor((int)this.FormsManager.WordVersion);
                    return ctlObj as OBDELIXWordTaskPane;
               }
               else
               {
                    // An object of any other type is left uncached, and the caller gets an
                    // exception.
                    throw(new Exception("The form is not OBDELIXWordTaskPane."));
               }
          }

          internal void DeleteFormsByHostHandle(IntPtr HostHandle)
          {
               try
               {
                    for (int i = 0; i < taskPaneInstances.Count; i++)
                    {
                         if (taskPaneInstances[i] != null)
                         {
                              if (taskPaneInstances[i].HostHandle == HostHandle)
                              {
                                   // Only hidden panes for the host are removed, so a visible pane
                                   // on that window is kept.
                                   if (!taskPaneInstances[i].Visible) 
                                   {
                                        taskPaneInstances.RemoveAt(i);
                                        i--;
                                   }
                              }
                         }
                    }
               }
               catch (Exception ex)
               {
                    ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
               }
          }

          internal int WordVersion()
          {
               // Needs both Collection and its Owner to be set.
               return (int)Collection.Owner.WordVersion;
          }

          internal void HideAllForms()
          {
               for (int i = 0; i < taskPaneInstances.Count; i++)
               {
                    if (taskPaneInstances[i] != null)
                    {
                         if (taskPaneInstances[i].Visible)
                         {
                              // Panes are only hidden here, not removed, so a plain forward loop
                              // is enough.
                              taskPaneInstances[i].ObdelixWdHide(true);
                         }
                    }
               }
          }

          internal void HideAllNotActiveForms()
          {
               for (int i = 0; i < taskPaneInstances.Count; i++)
               {
                    if (taskPaneInstances[i] != null)
                    {
                         // Visible panes that are not active are hidden. The active pane stays on
                         // screen.
                         if (taskPaneInstances[i].Visible & !taskPaneInstances[i].Active)
                         {
                              taskPaneInstances[i].ObdelixWdHide(true);
                         }
                    }
               }
          }

          internal void HideFormsForNotVisibleHostHandle()
          {
               for (int i = 0; i < taskPaneInstances.Count; i++)
               {
                    if (taskPaneInstances[i] != null)
                    {
                         // Hides panes whose host window is reported as not visible, whatever
                         // state the pane itself is in.
                         if (!WindowsAPI.IsWindowVisible(taskPaneInstances[i].HostHandle))
                         {
                              taskPaneInstances[i].ObdelixWdHide(true);
                         }
                    }
               }
          }

          internal void HideFormsByHostHandle(System.IntPtr HostHandle)
          {
               for (int i = 0; i < taskPaneInstances.Count; i++)
               {
                    if (taskPaneInstances[i] != null)
                    {
                         if (taskPaneInstances[i].HostHandle == HostHandle)
                         {
                              taskPaneInstances[i].ObdelixWdHide(true);
                         }
                    }
               }
          }

          internal void DeleteFormsForNotVisibleHostHandle()
          {
               try
               {
                    for (int i = 0; i < taskPaneInstances.Count; i++)
                    {
                         if (taskPaneInstances[i] != null)
                         {
                              if (!WindowsAPI.IsWindowVisible(taskPaneInstances[i].HostHandle)) 
                              {
                                   // Removes panes whose host window is not visible, stepping i
                                   // back after each removal as in DeleteAllForms.
                                   taskPaneInstances.RemoveAt(i);
                                   i--;
                              }
                         }
                    }
               }
               catch (Exception ex)
               {
                    ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
               }
          }

          internal void DeleteNotVisibleForms_()
          {
               try
               {
                    for (int i = 0; i < taskPaneInstances.Count; i++)
                    {
                         if (taskPaneInstances[i] != null)
                         {
                              // Removes every hidden pane, whichever host window it belongs to.
                              if (!taskPaneInstances[i].Visible) 
                              {
                                   taskPaneInstances.RemoveAt(i);
                                   i--;
                              }
                         }
                    }
               }
               catch (Exception ex)
               {
                    ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
               }
          }
          #endregion

          #region Private methods section.

          private void FormsHideShow()
          {
               try
               {
                    foreach (OBDELIXWordTaskPane formControl in taskPaneInstances)
                    {
                         if (formControl != null)
                         {
                              if (formControl.Visible)
                              {
                                   // Panes with LockVisible set are left where they are. Every
                                   // other visible pane is hidden and passed to TryShow, which
                                   // shows it again at the current Position.
                                   if (!formControl.LockVisible)
                                   {
                                        formControl.ObdelixWdHide(true);
                                        FormsManager.TryShow(formControl);
                                   }
                              }
                         }
                    }
               }
               catch (Exception ex)
               {
                    ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
               }
          }

          #endregion
     }
}
