/*
 * A typed list of task pane items that belongs to one OBDELIXWordTaskPanesManager, passed to the
 * internal constructor. Inserting an item gives that item a reference back to this list, and the
 * item reaches the manager through that reference. Before an item is removed, its cached pane
 * instances are deleted. Clear and Dispose dispose every item at run time, but only when an owner
 * is set.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Drawing.Design;
using ObroVik.Extensions;

namespace ObroVik.WD
{
     [TypeConverterAttribute("ObroVik.WD.Design.OBDELIXWordTaskPanesCollectionConverter, ObroVik.WD.2005.Design")]
     [ComVisible(false)]
     [EditorAttribute("ObroVik.WD.Design.OBDELIXWordTaskPanesCollectionEditor, ObroVik.WD.2005.Design", typeof(UITypeEditor))]
     public sealed class OBDELIXWordTaskPanesCollection : CollectionBase
     {
          #region Constructors.

          /// <summary>
          /// Creates a list with no owner, so Clear only empties the list and does not dispose the
          /// items.
          /// </summary>
          internal OBDELIXWordTaskPanesCollection()
          {
               this.owner = null;
          }
          internal OBDELIXWordTaskPanesCollection(OBDELIXWordTaskPanesManager owner)
          {
               this.owner = owner;
          }
          #endregion	

          private bool disposed         = false;
          private OBDELIXWordTaskPanesManager owner = null;

          /// <summary>
          /// The finalizer calls the same Dispose, and the disposed flag makes any call after the
          /// first do nothing.
          /// </summary>
          ~OBDELIXWordTaskPanesCollection()
          {
               Dispose();
          }
          public void Dispose()
          {
               if (!this.disposed)
               {
                    this.disposed = true;

                    if (Count > 0)
                    {
                         // With an owner at run time, this clear disposes each item, and each item
                         // takes itself out of this list while it is being disposed.
                         Clear();
                    }
                    
                    this.owner = null;

                    GC.SuppressFinalize(this);
               }
          }

          public void Clear()
          {
               // In design mode or with no owner, items are not disposed, and base.Clear only
               // drops the references.
               if (this.Owner != null && !this.Owner.DesignModeInternal)
               {
                    // This loop relies on the item's Dispose calling ReleaseCollection, which
                    // calls Remove and shrinks the list on each pass.
                    while(List.Count > 0)
                    {
                         this[0].Dispose();
                    }
               }
               base.Clear();
          }

          public OBDELIXWordTaskPanesManager Owner
          {
               get{return this.owner;}
          }

          public OBDELIXWordTaskPanesCollectionItem this[int index]
          {
               get{return (OBDELIXWordTaskPanesCollectionItem)List[index];}
          }

          public OBDELIXWordTaskPanesCollectionItem Add(OBDELIXWordTaskPanesCollectionItem formsItem)
          {
               // Adding an item that is already in the list returns that item and leaves the list
               // as it is, so the list holds no duplicates.
               if (List.Contains(formsItem)) return formsItem;
			

               if (!(List.Add(formsItem) < 0)) return formsItem;
			
               return null;
          }

          protected override void OnClear()
          {
               base.OnClear();
          }

          public void RemoveAt(int index)
          {
               // The item's pane instances are deleted while the item is still in the list, and
               // only then is the entry removed.
               this[index].DeleteAllForms();
               List.RemoveAt(index);
          }

          public int IndexOf(OBDELIXWordTaskPanesCollectionItem formsItem)
          {
               return List.IndexOf(formsItem);
          }

          public bool Contains(OBDELIXWordTaskPanesCollectionItem formsItem)
          {
               return List.Contains(formsItem);
          }
          protected override void OnInsertComplete(int index, object value)
          {
               base.OnInsertComplete(index, value);
               // Sets the item's collection reference, which the item's FormsManager property
               // needs in order to reach the owning manager.
               if (value as OBDELIXWordTaskPanesCollectionItem != null) (value as OBDELIXWordTaskPanesCollectionItem).SetCollection(this);
          }

          public void Remove(OBDELIXWordTaskPanesCollectionItem formsItem)
          {
               // An item that is not in the list is ignored, and its forms are left untouched.
               if (!(List.IndexOf(formsItem) == -1))
               {
                    formsItem.DeleteAllForms();
                    List.Remove(formsItem);
               }
          }
     }
}
