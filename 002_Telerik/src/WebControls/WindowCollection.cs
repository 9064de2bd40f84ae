/*
 * Keeps an ordered list of RadWindow objects for a RadWindowManager and mirrors membership changes
 * into the manager's Controls. Windows added through Add, Insert or AddRange become its child
 * controls, and Remove, RemoveAt, Clear and RemoveRange take them out again. A window can be
 * looked up by the object itself, by its ID string or by an integer position, and the indexer uses
 * the same lookup. Sorting, reversing and cloning act on the inner list only and leave the
 * manager's control order as it was.
 */
namespace Telerik.WebControls
{
	using System;
	using System.Collections;
	using System.Runtime.CompilerServices;
	using System.ComponentModel.Design;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using Telerik.RadWindowUtils;
	using System.Resources;

    /// <summary>
	/// RadWindow;
	/// RadWindowManager server controls.
	/// </summary>	
	public class WindowCollection: CollectionBase
	{
		/// <summary>
		/// Set by the constructor; every mirroring call dereferences it, so the collection needs a
		/// non-null manager before any add or removal.
		/// </summary>
		private RadWindowManager _ParentManager=null;

		public WindowCollection(RadWindowManager oManager)			
		{
			_ParentManager = oManager;
		}

		internal virtual int AddNew()
		{
			RadWindow inputItem = new RadWindow();			
			return List.Add(inputItem);
		}
		public virtual int Add(RadWindow inputItem)		
		{
			// The window is also added as a child control of the manager, so it renders with it;
			// AddNew changes only the list.
			_ParentManager.Controls.Add(inputItem);
			return List.Add(inputItem);
		}
		public virtual int IndexOf(Object inputItem)
		{
			if(inputItem is RadWindow)
			{
				return List.IndexOf(inputItem);
			}
			else if(inputItem is string)
			{
				// The loop returns the first window whose ID matches, so with duplicate IDs the
				// later windows cannot be reached by name.
				for (int i=0; i < List.Count; i++)
				{
					if(((Control)this.List[i]).ID == Convert.ToString(inputItem))
					{
						return i;
					}
				}
				return -1;
			}
			else if(inputItem is int)
			{
				// The integer is returned as is, without a range check, so 7 in a three-window
				// list fails only when the list is accessed.
				return (int)inputItem;
			}
			else
			{
				throw new ArgumentException(ExceptionString.CollectionIndexTypeException);
			}	
		}
		public virtual void Insert(int insertIndex, RadWindow inputItem)
		{
			// The window goes in among the controls just before the window it is inserted ahead of,
			// so other controls such as the templates label keep their place.
			_ParentManager.Controls.AddAt(insertIndex == List.Count ? _ParentManager.Controls.Count : _ParentManager.Controls.IndexOf((Control)List[insertIndex]), inputItem);
			List.Insert(insertIndex, inputItem);
		}
		public virtual void Remove(RadWindow inputItem)
		{
			_ParentManager.Controls.Remove(inputItem);
			List.Remove(inputItem);
		}
		public new void RemoveAt(int index)
		{
			_ParentManager.Controls.Remove((Control)List[index]);
			List.RemoveAt(index);
		}
		public new void Clear()
		{
			foreach (RadWindow window in List)
				_ParentManager.Controls.Remove(window);
			List.Clear();
		}
		public	virtual bool Contains(RadWindow inputItem)
		{
			return List.Contains(inputItem);
		}
		public virtual void CopyTo(RadWindow[] inputArray, int startCopyIndex)
		{
			List.CopyTo(inputArray, startCopyIndex);
		}
		public virtual void CopyTo(RadWindow[] inputArray)
		{
			List.CopyTo(inputArray, 0);
		}
		public virtual ArrayList CloneInner()
		{
			return (ArrayList) this.InnerList.Clone();
		}
		public virtual WindowCollection Clone()
		{
			WindowCollection oResultSet = new WindowCollection(this._ParentManager);
			// The copy shares the same window objects and manager but adds nothing to the
			// controls, and its Add or Remove still changes that manager's controls.
			oResultSet.InnerList.AddRange(this.InnerList);

			return oResultSet;
		}
		public virtual void Reverse()
		{
			this.InnerList.Reverse();
		}
		public virtual RadWindow[] ToArray()
		{
			return (RadWindow[])this.InnerList.ToArray(typeof(RadWindow));
		}
		public virtual void RemoveRange(int startIndex, int itemCount)
		{

			if (startIndex < 0)
			{
				throw new ArgumentOutOfRangeException("index", startIndex, ExceptionString.IndexOutOfRangeMessage);
			}

			if (itemCount < 0)
			{
				throw new ArgumentOutOfRangeException("count", itemCount, ExceptionString.IndexOutOfRangeMessage);
			}
			
			if ((startIndex + itemCount) > this.List.Count)
			{
				throw new ArgumentException(ExceptionString.InvalidRangeMessage);
			}
            
			// Only a zero count reaches this, since negatives were rejected above.
			if (itemCount <= 0)
			{
				return;
			}
			
			// Each pass removes at the same index because every RemoveAt shifts the rest down:
			// RemoveRange(1, 2) on [a,b,c,d] removes b then c, leaving [a,d].
			for (int index = 0; index < itemCount; index++)
			{
				this.RemoveAt(startIndex);
			}
		}

		public virtual void AddRange(RadWindow[] inputItems)
		{
		
			if (inputItems == null) 
			{
				throw new ArgumentNullException(ExceptionString.NullObjectMessage);
			}

			if (inputItems.Length <= 0) 
			{
				return;
			}

			// Each item goes through Add, so it joins the manager's controls as well.
			for(int index = 0; index < inputItems.Length; index++)
			{
				this.Add(inputItems[index]);
			}	
		}

		public virtual void Sort()
		{
			this.InnerList.Sort();
		}
		
		public virtual void Sort(System.Collections.IComparer itemComparer)
		{   
			this.InnerList.Sort(itemComparer);
		}

		public virtual void Sort(int startIndex, int itemCount, System.Collections.IComparer itemComparer)
		{
			if (startIndex < 0)
			{
				throw new ArgumentOutOfRangeException("index", startIndex, ExceptionString.IndexOutOfRangeMessage);
			}

			if (itemCount < 0)
			{
				throw new ArgumentOutOfRangeException("count", itemCount, ExceptionString.IndexOutOfRangeMessage);
			}

			if ((startIndex + itemCount) > this.Count)
			{
				throw new ArgumentException(ExceptionString.InvalidRangeMessage);
			}

			// A range of zero or one item is already in order, so the list is left untouched.
			if (itemCount <= 1)
			{
				return;
			}

			this.InnerList.Sort(startIndex, itemCount, itemComparer);
		}

		public virtual RadWindow this[Object obj] 
		{ 
			get 
			{ 
				return (RadWindow) this.List[IndexOf(obj)];
			} 
			set 
			{ 
				this.List[IndexOf(obj)] = value; 
			} 
		}

	}		
}
