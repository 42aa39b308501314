/*
 * Backs a WPF addin list that can be filtered three ways: by a global search text, by per-column
 * text and by per-column value picks chosen from column-header popup menus. InitializeData loads
 * the addin descriptions into a full list and asks the search helper for a search.
 * ISearch.SearchItems rebuilds the visible AddinList from that full list, writes a localized
 * summary into AdditionalInfo and shows or hides the filter button in each grid column header. The
 * header popups, opened through CommandColumnPopup, edit the shared filter dictionaries and
 * request a new search. ISearch.SearchItems does nothing until InitializeData has run, and
 * SearchItems does nothing until SetSearchHelper has stored a helper.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Input;
using System.Collections.ObjectModel;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Interfaces;
using PWUtil5;
using TorneRo;
using PWUtil.WPF.Classes.Data;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using PWUtil.Language.Classes;
using PWUtil.WPF.Classes.GridControl;
using System.Windows;
using System.ComponentModel;
using PWUtil.WPF.Classes.Action;
using System.Windows.Media;
using System.Windows.Threading;
using PWUtil.WPF.Windows;


namespace QuaneVel.Classes.ViewModel
{
	/// <summary>
	/// Implements ISearch so that a clsSearchHelper can drive the filtering. The full list, the
	/// filter dictionaries and the search text are shared between the popup actions and the search
	/// pass.
	/// </summary>
	public class clsVMAddinManager : clsVMBaseUI, ISearch
    {
		//--------------------------------------------------------------------------------
		#region PUBLIC DEFINITIONS
		//--------------------------------------------------------------------------------

		public const string CLNGSECTION = "wpfAddinManager";

		#endregion

		//--------------------------------------------------------------------------------
		#region PRIVATE DEFINITIONS
		//--------------------------------------------------------------------------------

		private List<clsVMAddinNodeItem> m_AddinAllList = null;
		/// <summary>
		/// Filtered list bound to the grid. Each completed search replaces it with a new collection
		/// instead of editing it, so bindings pick up the change only through the AddinList change
		/// notice.
		/// </summary>
		private ObservableCollection<clsVMAddinNodeItem> m_AddinList = null;
		/// <summary>
		/// Set by InitializeData. Until then ISearch.SearchItems returns at once, because
		/// m_AddinAllList would still be null.
		/// </summary>
		private bool m_InitializeDataCalled = false;
		/// <summary>
		/// Progress runs from 0 to 100, and 0 means the progress display is hidden.
		/// </summary>
		private float m_Progress = 0;
		/// <summary>
		/// Value at which the Progress setter last let the dispatcher run queued work. It is used
		/// to space out those pauses.
		/// </summary>
		private float m_ProgressOld = 0;
		private clsVMAddinNodeItem m_SelectedItem = null;

		private string m_AdditionalInfo = "";

		private string m_AddinInfoText;

		private string m_AddinOptionsText;

		/// <summary>
		/// Stored by ISearch.SetSearchHelper and disposed with this object. While it is null,
		/// SearchItems does nothing.
		/// </summary>
		private clsSearchHelper m_SearchHelper = null;
		/// <summary>
		/// List with all value item for each column used for filtering;
		/// key of return value => enumAddinNodeColumn;
		/// key of SortedList =>clsColumnFilterItem;
		/// </summary>
		private Dictionary<enumAddinNodeColumn, SortedList<string, clsColumnFilterItem>> m_ColumnFilterItemList = new Dictionary<enumAddinNodeColumn, SortedList<string, clsColumnFilterItem>>();

		/// <summary>
		/// List with active all value items for each column used for matching the items;
		/// key of return value => enumAddinNodeColumn;
		/// a column can have more compare values
		/// </summary>
		private Dictionary<enumAddinNodeColumn, System.Collections.Generic.List<object>> m_ColumnFilterItemMatchList = new Dictionary<enumAddinNodeColumn, List<object>>();

		/// <summary>
		/// Free text per column, entered in the popup dialog for columns that have no value
		/// choices. An entry exists only while its text is non-empty.
		/// </summary>
		private Dictionary<enumAddinNodeColumn, string> m_ColumnSearchTextList = new Dictionary<enumAddinNodeColumn, string>();

		/// <summary>
		/// Global text, checked against the whole item by passing a null column to MatchSearchText.
		/// </summary>
		private string m_SearchText = "";

		/// <summary>
		/// Grid whose header filter buttons are updated after each search. If it is null, searches
		/// still run but the buttons are left alone.
		/// </summary>
		private EnhancedDataGrid m_DataGrid = null;
		#endregion

		//--------------------------------------------------------------------------------
		#region CONSTRUCTION
		//--------------------------------------------------------------------------------

		public clsVMAddinManager()
			: base()
		{
			CommandColumnPopup = new clsCommand(CommandCommandColumnPopup_Action);
			
			// The button captions are looked up once, at construction, with English fallbacks.
			Language mlang = ((App)Application.Current).MainLanguage;
			m_AddinInfoText = mlang.GetString(CLNGSECTION, "btAddinInfo", "About");
			m_AddinOptionsText = mlang.GetString(CLNGSECTION, "btAddinOptions", "Options");
		}

		/// <summary>
		/// The search helper is disposed only on explicit disposal, but the reference is dropped in
		/// either case.
		/// </summary>
		protected override bool Dispose(bool disposing)
		{
			if (disposing)
			{
				if (m_SearchHelper != null) m_SearchHelper.Dispose();

			}

			m_SearchHelper = null;

			return base.Dispose(disposing);
		}

		#endregion

		//--------------------------------------------------------------------------------
		#region VIEWMODEL PROPERTY
		//--------------------------------------------------------------------------------

		public string AddinInfoText
		{
			get
			{
				return m_AddinInfoText;
			}
		}

		public string AddinOptionsText
		{
			get
			{
				return m_AddinOptionsText;
			}
		}



		public ObservableCollection<clsVMAddinNodeItem> AddinList
		{
			get
			{
				return m_AddinList;
			}
		}

		public string AdditionalInfo
		{
			get
			{
				return m_AdditionalInfo;
			}
			private set
			{
				if (m_AdditionalInfo != value)
				{
					m_AdditionalInfo = value;

					OnPropertyChanged("AdditionalInfo");
				}
			}
		}

		/// <summary>
		/// Its parameter is the clicked element inside a column header, from which the column and
		/// the grid are found.
		/// </summary>
		public ICommand CommandColumnPopup { get; private set; }

		/// <summary>
		/// Get list with list items away from the columnindex
		/// </summary>
		/// <param name="columnindex"></param>
		/// <returns></returns>
		private SortedList<string, clsColumnFilterItem> GetFilterList(
			enumAddinNodeColumn columnindex)
		{
			// Builds the value choices for a column once and caches them in
			// m_ColumnFilterItemList, so UseAsFilter flags toggled in a popup survive between
			// openings. InitializeData clears this cache. ColumnLoadAtStart gets two fixed
			// true/false choices, ColumnState gets one choice per enumAddinLoadState value and
			// ColumnVendor gets one per distinct vendor. Every other column gets an empty list,
			// which makes its popup offer a text search instead.
			SortedList<string, clsColumnFilterItem> mfilterlist = null;
			App mAppContext = (App)Application.Current;

			if (m_ColumnFilterItemList.ContainsKey(columnindex))
				mfilterlist = m_ColumnFilterItemList[columnindex];
			else
			{
				mfilterlist = new SortedList<string, clsColumnFilterItem>();
				switch (columnindex)
				{
					case enumAddinNodeColumn.ColumnLoadAtStart:
						mfilterlist.Add("load ad start", new clsColumnFilterItem(mAppContext.GetString(enumItemText.AddinLoadAtStart), true));
						mfilterlist.Add("not load at start", new clsColumnFilterItem(mAppContext.GetString(enumItemText.AddinNotLoadAtStart), false));
						break;
					case enumAddinNodeColumn.ColumnState:
						foreach (enumAddinLoadState mstate in (enumAddinLoadState[])Enum.GetValues(typeof(enumAddinLoadState)))
						{
							// The caption comes from the enumItemText member named
							// "AddinLoadState" plus the state name. If no member has that name,
							// AddinLoadStateNotLoaded is used.
							mfilterlist.Add(mstate.ToString(), new clsColumnFilterItem(
								mAppContext.GetString(ToolFunctions.ParseEnum<enumItemText>("AddinLoadState" + mstate.ToString(), enumItemText.AddinLoadStateNotLoaded)), mstate));
						}
						break;
					default:
						foreach (clsVMAddinNodeItem mitem in m_AddinAllList)
						{
							// The raw vendor string serves both as the sort key and as the compare
							// value. Only the displayed caption is replaced when the vendor is
							// empty.
							if (columnindex == enumAddinNodeColumn.ColumnVendor && !mfilterlist.ContainsKey(mitem.Vendor))
							{
								string sname = mitem.Vendor;
								if (string.IsNullOrEmpty(sname))
								{
									sname = mAppContext.GetString(enumItemText.EmptySearchItem);
								}

								mfilterlist.Add(mitem.Vendor, new clsColumnFilterItem(
									sname, mitem.Vendor));
							}
						}
						break;
				}
				// An empty list is cached too, so the column keeps offering the text search until
				// the cache is cleared.
				m_ColumnFilterItemList[columnindex] = mfilterlist;
			}

			return mfilterlist;
		}

		/// <summary>
		/// Always reports true.
		/// </summary>
		public bool IsSorted
		{
			get
			{
				return true;
			}
		}

		public float Progress
		{
			get
			{
				return m_Progress;
			}
			set
			{
				if (m_Progress != value)
				{
					bool changebeforehidden = false;
					// A move from or to zero changes ProgressVisible. In that case its notice is
					// raised and the baseline for throttling is reset.
					if (m_Progress <= 0 || value <= 0)
					{
						changebeforehidden = true;
					}

					m_Progress = value;

					OnPropertyChanged("Progress");

					if (changebeforehidden)
					{
						m_ProgressOld = m_Progress;
						OnPropertyChanged("ProgressVisible");
					}
					else
					{
						// Between nonzero values, the UI gets a pause only once progress has grown
						// by more than 5 since the last pause. For example, from 11 a pause comes
						// at 17 but not at 16.
						if (m_Progress > (m_ProgressOld + 5))
						{
							m_ProgressOld = m_Progress;

							// Invoking an empty action at Background priority blocks until queued
							// work of higher priority, such as rendering, has run. This lets the
							// progress bar redraw during a long search.
							Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, new Action(() => { }));
						}
					}
				}

			}
		}

		public bool ProgressVisible
		{
			get
			{
				return m_Progress > 0;
			}
		}

		public clsVMAddinNodeItem SelectedItem
		{
			get
			{
				return m_SelectedItem;
			}
			set
			{
				m_SelectedItem = value;

				OnPropertyChanged("SelectedItem");
			}
		}
		#endregion

		//--------------------------------------------------------------------------------
		#region VIEWMODEL METHODES
		//--------------------------------------------------------------------------------

		public void InitializeData(bool force = false)
		{

			// Without force, a second call keeps the existing list and filters. With force, the
			// list is rebuilt and the cached filter choices are dropped, but the active match
			// lists and texts are kept and applied to the new items.
			if (!force && m_AddinAllList != null) return;
			m_InitializeDataCalled = true;

			m_AddinAllList = new List<clsVMAddinNodeItem>();
			m_ColumnFilterItemList.Clear();

			foreach (KeyValuePair<string, clsAddinDesc> kvpair in clsAddinWrapper.FactoryGetAddinDescriptions())
			{
				// The addin under this one fixed key is left out of the list.
				if (kvpair.Key != "{B4FBB95B-9759-40F0-A360-62F22E96B6BA}")
				{
					m_AddinAllList.Add(new clsVMAddinNodeItem(this, kvpair.Value));

				}
			}
			
			// This only requests a search through the helper. If no helper is set yet, the list
			// stays unset until SetSearchHelper asks for one.
			SearchItems();
		}

		private void ShowColumnPopup(UIElement element, EnhancedDataGrid grid, enumAddinNodeColumn columnindex)
		{
			// Builds a new context menu on each call and opens it at the clicked element. The menu
			// holds a disable-filter entry, two sort entries, and then either one checkable entry
			// per cached value or a single text-search entry.
			Action<clsAction> maction = null;

			SortedList<string, clsColumnFilterItem> mlist = GetFilterList(columnindex);
			ContextMenu mContextMenu1 = new ContextMenu();
			
			App mapp = (App)Application.Current;

			/*disable Filter*/
			maction = new Action<clsAction>(
				(action) =>
				{
					// Clearing the flags keeps the cached checkmarks in step with the removed
					// match list.
					if (m_ColumnFilterItemList.ContainsKey(columnindex))
					{
						foreach (KeyValuePair<string, clsColumnFilterItem> item in m_ColumnFilterItemList[columnindex])
						{
							item.Value.UseAsFilter = false;
						}
					}
					// Only one of the two entries is removed, and the value-pick entry is checked
					// first.
					if (m_ColumnFilterItemMatchList.ContainsKey(columnindex))
					{
						m_ColumnFilterItemMatchList.Remove(columnindex);
					}
					else if (m_ColumnSearchTextList.ContainsKey(columnindex))
					{
						m_ColumnSearchTextList.Remove(columnindex);
					}
					SearchItems();
				});
			mContextMenu1.Items.Add(new clsAction(
				((ICatalogueItemUI)mapp).GetString(enumCatalogueItemText.SearchDisableFilter), maction).GetMenuItem());

			mContextMenu1.Items.Add(new Separator());

			/*Sort ascending*/
			maction = new Action<clsAction>(
				(action) =>
				{
					// The grid column is found by the enum member's name, which the header columns
					// are expected to carry.
					DataGridColumn hWCatTableColumn = grid.GetColumn(columnindex.ToString());
					if (hWCatTableColumn != null)
						grid.SetSort(hWCatTableColumn, System.ComponentModel.ListSortDirection.Ascending);

				});
			mContextMenu1.Items.Add(new clsAction(
				((ICatalogueItemUI)mapp).GetString(enumCatalogueItemText.SearchSortAscending), maction).GetMenuItem());

			/*Sort descending*/
			maction = new Action<clsAction>(
				(action) =>
				{
					DataGridColumn hWCatTableColumn = grid.GetColumn(columnindex.ToString());
					if (hWCatTableColumn != null)
						grid.SetSort(hWCatTableColumn, System.ComponentModel.ListSortDirection.Descending);

				});
			mContextMenu1.Items.Add(new clsAction(
				((ICatalogueItemUI)mapp).GetString(enumCatalogueItemText.SearchSortDescending), maction).GetMenuItem());

			mContextMenu1.Items.Add(new Separator());

			// create all search items found in the column
			if (mlist != null && mlist.Count > 0)
			{
				// Each lambda toggles its own pair and then rebuilds the column's match list from
				// all checked values. For example, with vendors A and B, checking A gives [A] and
				// then checking B gives [A, B]. If no value is left checked, the column's entry is
				// removed, so the column stops filtering.
				foreach (KeyValuePair<string, clsColumnFilterItem> pair in mlist)
				{
					/*define action*/
					maction = new Action<clsAction>
						(
							(action) =>
							{
								/*negate useasfilter state*/
								pair.Value.UseAsFilter = !pair.Value.UseAsFilter;

								/*build new filter list*/
								System.Collections.Generic.List<object> mfilterlist = new System.Collections.Generic.List<object>();
								foreach (KeyValuePair<string, clsColumnFilterItem> item in mlist)
								{
									if (item.Value.UseAsFilter) mfilterlist.Add(item.Value.CompareValue);
								}
								if (mfilterlist.Count > 0)
								{
									m_ColumnFilterItemMatchList[columnindex] = mfilterlist;
								}
								else if (m_ColumnFilterItemMatchList.ContainsKey(columnindex))
								{
									m_ColumnFilterItemMatchList.Remove(columnindex);
								}
								SearchItems();
							}
						);

					/*add menu item*/
					MenuItem mmitem = new clsAction(pair.Value.Value, maction).GetMenuItem();
					// The checkmark reflects the flag at the time the menu is built. This is
					// enough because the menu is rebuilt on every opening.
					mmitem.IsChecked = pair.Value.UseAsFilter;
					mContextMenu1.Items.Add(mmitem);
				}
			}
			else
			{
				/*define action*/
				maction = new Action<clsAction>
					(
						(action) =>
						{
							// The dialog is prefilled with the column's current text. Confirming
							// with an empty text removes the column's text filter, while
							// cancelling the dialog changes nothing and runs no search.
							string smatchtext = "";
							if (m_ColumnSearchTextList.ContainsKey(columnindex))
								smatchtext = m_ColumnSearchTextList[columnindex];
							if (wndGetSearchText.FactoryShowDialog(
								Window.GetWindow(element),
								mapp.MainLanguage.GetString(CLNGSECTION, columnindex.ToString(), columnindex.GetDescription()), ref smatchtext))
							{
								if (smatchtext != "")
								{
									m_ColumnSearchTextList[columnindex] = smatchtext;
								}
								else if (m_ColumnSearchTextList.ContainsKey(columnindex))
								{
									m_ColumnSearchTextList.Remove(columnindex);
								}
								SearchItems();
							}
						}
					);

				/*add menu item*/
				mContextMenu1.Items.Add(new clsAction(((ICatalogueItemUI)mapp).GetString(enumCatalogueItemText.SearchText), maction).GetMenuItem());
			}

			// Placing the menu at the clicked element makes it open under the header button.
			mContextMenu1.PlacementTarget = element;
			mContextMenu1.IsOpen = true;
		}

		public void SetDataGrid(EnhancedDataGrid datagrid)
		{
			// Only stored; it is read at the end of each search to update the header filter
			// buttons.
			m_DataGrid = datagrid;
		}

		#endregion

		//--------------------------------------------------------------------------------
		#region INTERFACE ISEARCH
		//--------------------------------------------------------------------------------

		bool ISearch.IsResetAllButtonVisible
		{
			get { return true; }
		}

		/// <summary>
		/// Clears every kind of filter. The search itself is not started here: only a real change
		/// of SearchText raises SearchTextChanged, so nothing is raised if the text was already
		/// empty.
		/// </summary>
		void ISearch.ResetAllFilters()
		{
			//disable all serach items found
			foreach (KeyValuePair<enumAddinNodeColumn, SortedList<string, clsColumnFilterItem>> pairlist in m_ColumnFilterItemList)
			{
				foreach (KeyValuePair<string, clsColumnFilterItem> pair in pairlist.Value)
				{
					pair.Value.UseAsFilter = false;
				}
			}

			//reset match list
			m_ColumnFilterItemMatchList.Clear();
			m_ColumnSearchTextList.Clear();

			SearchText = "";
		}


		void ISearch.SearchItems(bool backgroundsearch)
		{
			if (!m_InitializeDataCalled)
				return; // no items initialized

			// Starting at 1 makes ProgressVisible true before the loop runs.
			Progress = 1;

			bool mbackgroundsearchcanceled = false;

			// compute percentage for each item searched
			int percentageoffset = (int)Progress + 10;
			// The loop's progress spans from offset 11 up to 100. For example, with 4 items the
			// steps are 11 + (int)(0.25 × 89) = 33, then 55, 77 and 100.
			float percentagelength = 100 - percentageoffset;
			int percentagecount = 0;

			ObservableCollection<clsVMAddinNodeItem> maddinList = new ObservableCollection<clsVMAddinNodeItem>();

			foreach (clsVMAddinNodeItem mitem in m_AddinAllList)
			{
				// stop thread if canceled
				if (backgroundsearch)
				{
					// Checked before each item. On cancel the loop stops, and the previous list
					// and summary stay in place.
					mbackgroundsearchcanceled = m_SearchHelper.BackgroundSearchCancled;
					if (mbackgroundsearchcanceled) break;
				}

				//update progress bar
				percentagecount++;
				int percentage = percentageoffset + (int)(((float)percentagecount / (float)m_AddinAllList.Count) * percentagelength);

				if (percentage > Progress)
				{
					Progress = percentage;
				}

				//check if item match

				bool addthis = true;

				// An item is kept only if it passes the global text, every column text and every
				// column value list, in that order. Each stage stops at its first mismatch.
				if (!string.IsNullOrEmpty(m_SearchText))
				{
					addthis = mitem.MatchSearchText(null, m_SearchText);
				}

				if (addthis)
				{
					foreach (KeyValuePair<enumAddinNodeColumn, string> pairmatchtext in m_ColumnSearchTextList)
					{
						addthis = mitem.MatchSearchText(pairmatchtext.Key, pairmatchtext.Value);
						if (!addthis) break;
					}
				}

				if (addthis)
				{
					foreach (KeyValuePair<enumAddinNodeColumn, List<object>> pairmatchlist in m_ColumnFilterItemMatchList)
					{
						addthis = mitem.MatchColumn(pairmatchlist.Key, pairmatchlist.Value);
						if (!addthis) break;
					}
				}


				if (addthis)
				{
					maddinList.Add(mitem);
				}

			}// foreach (clsVMAddinNodeItem mitem in m_AddinAllList)


			// The new list and summary are published only for a search that was not cancelled.
			if (!mbackgroundsearchcanceled)
			{
				m_AddinList = maddinList;

				if (m_AddinList.Count == 0)
				{
					m_AdditionalInfo = ((App)Application.Current).MainLanguage.GetString(CLNGSECTION, "SearchNothingFound", "No addins available.");
				}
				else if (string.IsNullOrEmpty(m_SearchText) &&
					m_ColumnFilterItemMatchList.Count == 0 && m_ColumnSearchTextList.Count == 0)
				{

					m_AdditionalInfo = ((App)Application.Current).MainLanguage.GetString(CLNGSECTION, "SearchItemsFound", "%s1 addins available.",
						m_AddinList.Count.ToString());

				}
				else
				{
					// With filters active, the summary lists each filter as "description <values>"
					// joined by "; ", with a leading space before the first one. That text goes
					// into the SearchSummary string together with the shown and total counts.
					m_AdditionalInfo = "";

					if (!string.IsNullOrEmpty(m_SearchText))
					{
						m_AdditionalInfo += (m_AdditionalInfo != "" ? "; " : " ") +
							((App)Application.Current).MainLanguage.GetString(CLNGSECTION, "SearchText", "searchtext <%s1>", m_SearchText) + " ";
					}

					foreach (KeyValuePair<enumAddinNodeColumn, List<object>> pair in m_ColumnFilterItemMatchList)
					{
						string ssearchfor = "";
						foreach (object ovalue in pair.Value)
						{
							// A null or empty compare value, such as an empty vendor, is listed
							// under the localized empty-item caption.
							if (ovalue == null || string.IsNullOrEmpty(ovalue.ToString()))
							{
								ssearchfor += (ssearchfor != "" ? ", " : "") + ((App)Application.Current).GetString(enumItemText.EmptySearchItem);
							}
							else
							{
								ssearchfor += (ssearchfor != "" ? ", " : "") + (ovalue != null ? ovalue.ToString() : null);
							}
						}
						if (ssearchfor != "")
						{
							ssearchfor = pair.Key.GetDescription() + " <" + ssearchfor + ">";
						}
						m_AdditionalInfo += (m_AdditionalInfo != "" ? "; " : " ") + ssearchfor;
					}

					foreach (KeyValuePair<enumAddinNodeColumn, string> pair in m_ColumnSearchTextList)
					{
						m_AdditionalInfo += (m_AdditionalInfo != "" ? "; " : " ") + pair.Key.GetDescription() + " <" + pair.Value + ">";
					}


					m_AdditionalInfo =
						((App)Application.Current).MainLanguage.GetString(CLNGSECTION, "SearchSummary",
						"%s1 from %s2 compatible addins for %s3 available.", m_AddinList.Count.ToString(), m_AddinAllList.Count.ToString(), m_AdditionalInfo);
				}

				// The selection is cleared because the old item may be missing from the new list.
				// The notices below are raised by hand because both values were set through their
				// fields.
				SelectedItem = null;

				OnPropertyChanged("AddinList");
				OnPropertyChanged("AdditionalInfo");
			}



			// Stepping to 100 and then to 0 completes the bar and, through the setter's zero case,
			// hides it.
			Progress = 100;
			Progress = 0;

			// set color of filter button
			EnhancedDataGrid grid = m_DataGrid;
			if (grid != null)
			{
				// For each column enum value that matches a grid column by name, the header button
				// btSearchFilter is shown only while that column has a non-empty value list or
				// text filter.
				foreach (enumAddinNodeColumn columnindex in (enumAddinNodeColumn[])Enum.GetValues(typeof(enumAddinNodeColumn)))
				{
					DataGridColumn column = null;
					foreach (DataGridColumn columnt in grid.Columns)
					{
						if (DataGridUtil.GetName(columnt) == columnindex.ToString())
						{
							column = columnt;
							break;
						}
					}
					if (column != null)
					{
						bool isFilter = false;

						foreach (KeyValuePair<enumAddinNodeColumn, List<object>> pair in m_ColumnFilterItemMatchList)
						{
							if (pair.Key == columnindex)
							{
								if (pair.Value.Count > 0)
								{
									isFilter = true;
									break; // FOR: foreach (KeyValuePair<enumAddinNodeColumn, List<object>> pair in m_ColumnFilterItemMatchList)
								}
							}
						}

						if (!isFilter)
						{
							foreach (KeyValuePair<enumAddinNodeColumn, string> pair in m_ColumnSearchTextList)
							{
								if (pair.Key == columnindex)
								{
									if (!string.IsNullOrEmpty(pair.Value))
									{
										isFilter = true;
										break; // FOR: foreach (KeyValuePair<enumAddinNodeColumn, string> pair in m_ColumnSearchTextList)
									}
								}
							}
						}

						DataGridColumnHeader mHeader = DataGridUtil.GetColumnHeaderFromColumn(grid, column);

						if (mHeader != null)
						{
							Button mButton = DataGridUtil.FindChild<Button>(mHeader, "btSearchFilter");
							if (mButton != null)
							{
								mButton.Visibility = isFilter ? Visibility.Visible : Visibility.Collapsed;
							}
						}
					}
				}
			}

		}

		/// <summary>
		/// The helper is stored and a search is requested at once, so data loaded before the helper
		/// was attached becomes visible.
		/// </summary>
		void ISearch.SetSearchHelper(clsSearchHelper searchhelper)
		{
			m_SearchHelper = searchhelper;
			this.SearchItems();
		}

		/// <summary>
		/// Does nothing until a helper is set. Whether the search then runs in the background is
		/// decided by the helper.
		/// </summary>
		public void SearchItems()
		{
			if (m_SearchHelper != null)
				m_SearchHelper.SearchItems();
		}
		/// <summary>
		/// Setting this does not search directly. An actual change raises SearchTextChanged for
		/// whoever listens.
		/// </summary>
		public string SearchText
		{
			get
			{
				return m_SearchText;
			}
			set
			{
				if (m_SearchText != value)
				{
					m_SearchText = value;

					OnPropertyChanged("SearchText");

					if (SearchTextChanged != null)
						SearchTextChanged(this, new EventArgs());
				}
			}
		}

		public event EventHandler SearchTextChanged;

		#endregion

		//--------------------------------------------------------------------------------
		#region PRIVATE METHODS
		//--------------------------------------------------------------------------------

		private void CommandCommandColumnPopup_Action(object parameter)
		{
			// Walks up the visual tree from the clicked element to its DataGridColumnHeader, then
			// on to the owning EnhancedDataGrid. The header column's name must parse
			// case-sensitively as an enumAddinNodeColumn; otherwise an internal-error message is
			// shown instead of the popup.
			try
			{
				PWDebug.TraceIn();


				UIElement selectedobject = parameter as UIElement;

				// find datagridcolum from the event
				DependencyObject dependencyObj = (DependencyObject)parameter;

				// A parameter that is not a DependencyObject makes the cast above throw, and the
				// catch reports the exception.
				while (dependencyObj != null)
				{
					if (dependencyObj is System.Windows.Controls.Primitives.DataGridColumnHeader)
						break;

					dependencyObj = VisualTreeHelper.GetParent(dependencyObj);
				}


				// If no header is found, the second walk starts from null, grid stays null and
				// nothing is shown.
				System.Windows.Controls.Primitives.DataGridColumnHeader datagridcolumnheader = dependencyObj as System.Windows.Controls.Primitives.DataGridColumnHeader;

				// find datagrid from the event
				while (dependencyObj != null)
				{
					if (dependencyObj is EnhancedDataGrid)
						break;

					dependencyObj = VisualTreeHelper.GetParent(dependencyObj);
				}

				EnhancedDataGrid grid = dependencyObj as EnhancedDataGrid;

				// get columnindex from the colname
				if (grid != null)
				{
					string columnName = DataGridUtil.GetName(datagridcolumnheader.Column);

					enumAddinNodeColumn columnindex;
					// Passing false makes the parse case-sensitive, so the column name must match
					// the enum member exactly.
					if (!Enum.TryParse(columnName, false, out columnindex))
					{
						((App)Application.Current).MessageBox("Internal error colname <" + columnName + "> not defined!");
					}
					else
					{
						ShowColumnPopup(selectedobject, grid, columnindex);
					}
				}
				PWDebug.TraceOut(null);

			}
			catch (Exception ex)
			{
				PWDebug.ShowException(ex);
			}
		}

		#endregion
	}
}
