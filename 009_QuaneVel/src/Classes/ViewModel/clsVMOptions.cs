/*
 * Backs the options page. The constructor loads the stored program parameters into bindable
 * properties, and the save command writes them back and saves them. Choosing another language
 * rebuilds the project view sort list in that language and hands the language to the callback
 * given at construction.
 */
using QuaneVel.Classes.Actions;
using QuaneVel.Classes.Helper;
using QuaneVel.Classes.Data;
using JALREFEN.Enumerations;
using PWUtil.Language.Classes;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil5;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Input;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMOptions : PWUtil.WPF.Classes.ViewModel.clsVMBaseUI
	{
		#region private
		/// <summary>
		/// Display items for the project view sort choice, rebuilt whenever the language changes;
		/// the constructor picks the stored choice by its position in this list.
		/// </summary>
		private List<clsDataItem> m_ProjectViewSortList = null;
		private PWUtil.Language.Classes.LanguageDescription m_SelectedLanguage = null;
		private Action<PWUtil.Language.Classes.Language> m_UpdateLanguageCallback = null;
		#endregion

		#region public
		public clsVMOptions(Action<PWUtil.Language.Classes.Language> updatelanguagecb)
			: base()
		{
			m_UpdateLanguageCallback = updatelanguagecb;

			CommandSave = new PWUtil.WPF.Classes.General.clsCommand(CommandSave_Action);

			// The list has to exist before SelectedProjectViewSort is taken from it, so it is
			// built first.
			UpdateProjectViewSortList(((TorneRo.App)Application.Current).MainLanguage);

			// Indexes by the stored sort value, so the order of entries in
			// UpdateProjectViewSortList must match the enum's integer values.
			SelectedProjectViewSort = m_ProjectViewSortList[(int)PWApp.ProgramParameterProjectViewSort];
			SingleInstance = Convert.ToBoolean(PWApp.ProgramParameterSingleInstance.Value);
			ShowError = Convert.ToBoolean(PWApp.ProgramParameterShowDTMErrorMessages.Value);
			UseExternalCatalogueScanner = Convert.ToBoolean(PWApp.ProgramParameterUseExternalCatalogScanner.Value);
			UseUpdateService = Convert.ToBoolean(PWApp.ProgramParameterUseUpdateService.Value);

			m_SelectedLanguage = ((TorneRo.App)Application.Current).MainLanguage.SelectedLanguage;
		}
		#endregion

		public System.Windows.Input.ICommand CommandSave { get; private set; }

		public System.Collections.Generic.IList<LanguageDescription> LanguageList
		{
			get
			{
				// Builds a new list on every read, ordered by Name; SortedList.Add throws on a
				// duplicate name.
				SortedList<string, LanguageDescription> sortlist = new SortedList<string, LanguageDescription>();
				foreach (LanguageDescription ld in ((TorneRo.App)Application.Current).MainLanguage.LanguageList)
				{
					sortlist.Add(ld.Name, ld);
				}
				return sortlist.Values;
			}
		}

		public List<clsDataItem> ProjectViewSortList
		{
			get
			{
				return m_ProjectViewSortList;
			}
		}

		public LanguageDescription SelectedLanguage
		{
			get
			{
				return m_SelectedLanguage;
			}
			set
			{
				// Setting the same value again does nothing. A null value is stored but neither
				// rebuilds the list nor calls the callback.
				if (m_SelectedLanguage != value)
				{
					m_SelectedLanguage = value;
					if (m_SelectedLanguage != null && m_UpdateLanguageCallback != null)
					{
						// A new Language is built from the app's MainLanguage and set to the
						// chosen LCID; it then localizes the sort list and goes to the callback.
						PWUtil.Language.Classes.Language language = new PWUtil.Language.Classes.Language(((TorneRo.App)Application.Current).MainLanguage);
						language.SetLanguageLCID(m_SelectedLanguage.LCID);
						UpdateProjectViewSortList(language);
						m_UpdateLanguageCallback(language);
					}
				}
			}
		}

		public clsDataItem SelectedProjectViewSort
		{
			get;
			set;
		}

		public bool ShowError
		{
			get;
			set;
		}

		public bool SingleInstance
		{
			get;
			set;
		}

		public bool UseExternalCatalogueScanner
		{
			get;
			set;
		}

		public bool UseUpdateService
		{
			get;
			set;
		}

		#region public

		public override void CloseUI()
		{
		}

		protected override bool Dispose(bool disposing)
		{
			return base.Dispose(disposing);
		}

		#endregion

		#region private
		private void CommandSave_Action(object parameter)
		{
			try
			{
				PWDebug.TraceIn();

				// Compared before the stored value is overwritten further down, so the message
				// appears only when this setting has actually changed.
				if (Convert.ToBoolean(PWApp.ProgramParameterUseUpdateService.Value) != UseUpdateService)
				{
					((TorneRo.App)Application.Current).MessageBox(TorneRo.enumItemText.MsgUpdateServiceChangeAcriveAfterProgramRestart);
				}

				PWApp.ProgramParameterSingleInstance.Value = SingleInstance;
				PWApp.ProgramParameterShowDTMErrorMessages.Value = ShowError;
				PWApp.ProgramParameterUseExternalCatalogScanner.Value = UseExternalCatalogueScanner;
				// The language is stored by its FileExtension, and the sort choice by the Id of
				// the selected item.
				PWApp.ProgramParameterLanguage.ValueFromString = SelectedLanguage.FileExtension;
				PWApp.ProgramParameterProjectViewSort = (JALREFEN.Enumerations.QuaneVelEnumProjectViewSort)SelectedProjectViewSort.Id;
				PWApp.ProgramParameterUseUpdateService.Value = UseUpdateService;
				// All parameter values are set first so that one SaveOptions call persists them
				// together.
				PWApp.SaveOptions();

				PWDebug.TraceOut();
			}
			catch (Exception ex)
			{
				PWDebug.ShowException(ex);
			}
		}

		/// <summary>
		/// Each entry pairs a text from the "wpfOptions" section, falling back to the enum's
		/// description, with the enum value as Id. OnPropertyChanged tells the view that the list
		/// object was replaced.
		/// </summary>
		private void UpdateProjectViewSortList(PWUtil.Language.Classes.Language language)
		{
			m_ProjectViewSortList = new List<clsDataItem>();
			m_ProjectViewSortList.Add(new clsDataItem(language.GetString("wpfOptions", "ProjectViewColumnTagname", QuaneVelEnumProjectViewSort.SortByTag.GetDescription()), (int)QuaneVelEnumProjectViewSort.SortByTag));
			m_ProjectViewSortList.Add(new clsDataItem(language.GetString("wpfOptions", "ProjectViewColumnAddress", QuaneVelEnumProjectViewSort.SortByPath.GetDescription()), (int)QuaneVelEnumProjectViewSort.SortByPath));
			m_ProjectViewSortList.Add(new clsDataItem(language.GetString("wpfOptions", "ProjectViewColumnChannel", QuaneVelEnumProjectViewSort.SortByChannelNumber.GetDescription()), (int)QuaneVelEnumProjectViewSort.SortByChannelNumber));
			m_ProjectViewSortList.Add(new clsDataItem(language.GetString("wpfOptions", "ProjectViewColumnDeviceName", QuaneVelEnumProjectViewSort.SortByDeviceName.GetDescription()), (int)QuaneVelEnumProjectViewSort.SortByDeviceName));

			OnPropertyChanged("ProjectViewSortList");
		}
		#endregion

	}
}
