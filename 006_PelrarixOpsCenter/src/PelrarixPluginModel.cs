/*
 * A WPF view model for a plate-recognition plugin. It holds the search filters, the result pages,
 * the live detections and the list selections, and raises PropertyChanged for every bound value.
 * Plate and list searches run on one BackgroundWorker at a time, block on _helix6Service tasks,
 * and write records and paging text back into properties. Live plates arrive through the
 * event-aggregator handlers and are merged into a capped list ordered by time. The valid-login
 * event loads cameras and lists and restores the stored whitelist and blacklist choices. The model
 * also listens to its own PropertyChanged to move the host overlay, seek host video and fetch
 * details for alarmed live plates.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Media;
using NLog;
using Pelco.Phoenix.PluginHostInterfaces;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.OpsCenter.Converters;
using Pelrarix.OpsCenter.Events;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter
{
	public class PelrarixPluginModel : INotifyPropertyChanged, IPelrarixPluginModel, IHandleAsync<ValidLoginCredentialEvent>,
		IHandleAsync<NewPlateEvent>, IHandleAsync<UpdatePlateEvent>, IHandle<SignalRConnectedEvent>, IHandle<SignalRDisconnectedEvent>
	{
		private bool _showImage;
		public bool ShowImage
		{
			get { return _showImage; }
			set
			{
				// Same-value assignments return early, so the self-subscribed handler does not
				// move the overlay or seek video again for a no-op change.
				if (value == _showImage) return;
				_showImage = value;
				NotifyPropertyChanged();
			}
		}

		private bool _signalRconnected;
		public Brush SignalRColor
		{
			// Computed with no backing field, so the SignalRConnected setter must also raise
			// "SignalRColor" for bindings to repaint.
			get { return SignalRConnected ? Brushes.Black : Brushes.Red; }
		}
		public bool SignalRConnected
		{
			get { return _signalRconnected; }
			set
			{
				_signalRconnected = value;
				NotifyPropertyChanged();
				NotifyPropertyChanged("SignalRColor");
			}
		}

		private AlarmOption _alarmOption = AlarmOption.Both;
		private AuthOption _authOption = AuthOption.Both;

		/// <summary>
		/// Subtracts the current hour, minute and second from the local time, giving today's date
		/// at midnight plus any leftover milliseconds. For example, 14:35:20.250 becomes
		/// 00:00:20.250 minus twenty seconds, which is 00:00:00.250 today.
		/// </summary>
		private static DateTime DefaultDateFrom()
		{
			var dt = DateTime.Now;

			dt = dt.Subtract(new TimeSpan(dt.Hour, dt.Minute, dt.Second));

			return dt;
		}

		public AlarmOption AlarmOption
		{
			get { return _alarmOption; }
			set
			{
				_alarmOption = value;
				NotifyPropertyChanged();
			}
		}
		public AuthOption AuthOption
		{
			get { return _authOption; }
			set
			{
				_authOption = value;
				NotifyPropertyChanged();
			}
		}

		private DateTime? _dateFrom = DefaultDateFrom();
		public DateTime? DateFrom
		{
			get { return _dateFrom; }
			set
			{
				_dateFrom = value;
				NotifyPropertyChanged();
			}
		}

		private DateTime? _dateTo;
		public DateTime? DateTo
		{
			get { return _dateTo; }
			set
			{
				_dateTo = value;
				NotifyPropertyChanged();
			}
		}

		private VxCameraResource _camera;
		public VxCameraResource SelectedCamera
		{
			get { return _camera; }
			set
			{
				_camera = value;
				NotifyPropertyChanged();
			}
		}

		private string _liveComments = "";
		public string LiveComments
		{
			get { return _liveComments; }
			set
			{
				_liveComments = value;
				NotifyPropertyChanged();
			}
		}

		private string _liveDescription = "";
		public string LiveDescription
		{
			get { return _liveDescription; }
			set
			{
				_liveDescription = value;
				NotifyPropertyChanged();
			}
		}

		/// <summary>
		/// The property handler treats tab 0 as the search results, tab 1 as Lists and tab 2 as
		/// live. Starting at 2 makes the live tab the one whose selection seeks video.
		/// </summary>
		private int _selectedTab = 2;
		public int SelectedTab
		{
			get { return _selectedTab; }
			set
			{
				_selectedTab = value;
				NotifyPropertyChanged();
			}
		}

		
		private PlateResource _plateLiveTable;
		public PlateResource SelectedPlateLiveTable
		{
			get { return _plateLiveTable; }
			set
			{
				_plateLiveTable = value;
				NotifyPropertyChanged();
				// Raising SelectedPlateLive here is what makes the property handler clear and
				// reload LiveComments and LiveDescription for the new row.
				NotifyPropertyChanged("SelectedPlateLive");
			}
		}

		
		private List<PlateResource> _platesLive;
		public List<PlateResource> PlatesLive
		{
			get { return _platesLive; }
			set
			{
				_platesLive = value;
				NotifyPropertyChanged();
				// Swapping the live list can change SelectedPlateLive when no row is picked,
				// because that property then falls back to the first live plate.
				NotifyPropertyChanged("SelectedPlateLive");
			}
		}

		/// <summary>
		/// Returns the explicitly clicked live row if there is one; otherwise the newest live
		/// plate, which is index 0 because UpdateLiveInfo sorts by TakenOn descending; otherwise
		/// null.
		/// </summary>
		public PlateResource SelectedPlateLive
		{
			get
			{
				if (SelectedPlateLiveTable != null)
					return SelectedPlateLiveTable;

				if (_platesLive != null && _platesLive.Count > 0)
					return _platesLive[0];

				return null;
			}
		}

		/// <summary>
		/// The template for new list entries is active from one day ago until 365 days ahead,
		/// converted to UTC. These times are fixed once, when the model is constructed.
		/// </summary>
		private ListItemResource _newItem = new ListItemResource
		{
			ActiveFrom = DateTime.Now.AddDays(-1).ToUniversalTime(),
			ActiveUntil = DateTime.Now.AddDays(365).ToUniversalTime()
		};
		public ListItemResource NewItem
		{
			get { return _newItem; }
			set
			{
				_newItem = value;
				NotifyPropertyChanged();
				NotifyPropertyChanged("SelectedItemList");
			}
		}

		private ListItemResource _item;
		public ListItemResource SelectedItem
		{
			get { return _item; }
			set
			{
				_item = value;
				NotifyPropertyChanged();
				NotifyPropertyChanged("SelectedItemList");
			}
		}

		private List<ListItemResource> _listItems;
		public List<ListItemResource> ListItems
		{
			get { return _listItems; }
			set
			{
				_listItems = value;
				NotifyPropertyChanged();
			}
		}

		private PlateResource _plate;
		public PlateResource SelectedPlate
		{
			get { return _plate; }
			set
			{
				_plate = value;
				NotifyPropertyChanged();
			}
		}

		private List<PlateResource> _plates;
		public List<PlateResource> Plates
		{
			get { return _plates; }
			set
			{
				_plates = value;
				NotifyPropertyChanged();
			}
		}



		/// <summary>
		/// Resolves the list that owns SelectedItem. It returns null when either side is null or no
		/// Id matches, and SingleOrDefault throws if two lists share that Id.
		/// </summary>
		public PlateListResource SelectedItemList
		{
			get
			{
				if (SelectedItem == null)
					return null;
				if (Lists == null)
					return null;
				return Lists.Where(x => x.Id == SelectedItem.ListId).SingleOrDefault();
			}
		}

		private PlateListResource _selectedList;
		public PlateListResource SelectedList
		{
			get { return _selectedList; }
			set
			{
				// Any Id of zero or less clears the selection, including the -1 "All lists" entry
				// added at login. DoSearchList then falls back to list Id 0.
				if (value != null && value.Id > 0)
				{
					_selectedList = value;
				}
				else
					_selectedList = null;
				NotifyPropertyChanged("SelectedList");
			}
		}

		private PlateListResource _selectedWhitelist;
		public PlateListResource SelectedWhitelist
		{
			get { return _selectedWhitelist; }
			set
			{
				// Only a positive Id is written to the configuration. A null or non-positive value
				// clears the selection but leaves the stored Whitelist Id as it was, and Store
				// still runs in both cases.
				if (value != null && value.Id > 0)
				{
					_selectedWhitelist = value;
					_config.LoginCredentials.Whitelist = value.Id;
				}
				else
					_selectedWhitelist = null;
				_config.Store();
				NotifyPropertyChanged();
			}
		}

		private PlateListResource _selectedBlacklist;
		public PlateListResource SelectedBlacklist
		{
			get { return _selectedBlacklist; }
			set
			{
				// Same rule as SelectedWhitelist: only a positive Id is saved to the stored
				// Blacklist setting.
				if (value != null && value.Id > 0)
				{
					_selectedBlacklist = value;
					_config.LoginCredentials.Blacklist = value.Id;
				}
				else
					_selectedBlacklist = null;
				_config.Store();
				NotifyPropertyChanged();
			}
		}

		private List<PlateListResource> _lists;
		public List<PlateListResource> Lists
		{
			get { return _lists; }
			set
			{
				_lists = value;
				NotifyPropertyChanged();
				NotifyPropertyChanged("SelectedItemList");
			}
		}

		private List<PlateListResource> _whitelists;
		public List<PlateListResource> Whitelists
		{
			get { return _whitelists; }
			set
			{
				_whitelists = value;
				NotifyPropertyChanged();
				NotifyPropertyChanged("SelectedWhitelist");
			}
		}

		private List<PlateListResource> _blacklists;
		public List<PlateListResource> Blacklists
		{
			get { return _blacklists; }
			set
			{
				_blacklists = value;
				NotifyPropertyChanged();
				NotifyPropertyChanged("SelectedBlacklist");
			}
		}


		private List<VxCameraResource> _cameras;
		public List<VxCameraResource> Cameras
		{
			get { return _cameras; }
			set
			{
				_cameras = value;
				NotifyPropertyChanged();
			}
		}

		private string _plateNumber = "";
		public string PlateNumber
		{
			get { return _plateNumber; }
			set
			{
				_plateNumber = value;
				NotifyPropertyChanged();
			}
		}

		private string _TotalRecords = "";
		public string TotalRecords
		{
			get { return _TotalRecords; }
			set
			{
				_TotalRecords = value;
				NotifyPropertyChanged();
			}
		}

		private string _pageNumber = "";
		public string PageNumber
		{
			get { return _pageNumber; }
			set
			{
				_pageNumber = value;
				NotifyPropertyChanged();
			}
		}

		private string _totalPages = "";
		public string TotalPages
		{
			get { return _totalPages; }
			set
			{
				_totalPages = value;
				NotifyPropertyChanged();
			}
		}


		private string _TotalRecordsList = "";
		public string TotalRecordsList
		{
			get { return _TotalRecordsList; }
			set
			{
				_TotalRecordsList = value;
				NotifyPropertyChanged();
			}
		}

		private string _pageNumberList = "";
		public string PageNumberList
		{
			get { return _pageNumberList; }
			set
			{
				_pageNumberList = value;
				NotifyPropertyChanged();
			}
		}

		private string _totalPagesList = "";
		public string TotalPagesList
		{
			get { return _totalPagesList; }
			set
			{
				_totalPagesList = value;
				NotifyPropertyChanged();
			}
		}
		/// <summary>
		/// Read as hours by AddSelectedToList, through AddHours, when it sets how long a
		/// quick-added plate stays active.
		/// </summary>
		public int Listtime
		{
			get { return _config.LoginCredentials.Listtime; }
			set
			{
				_config.LoginCredentials.Listtime = value;
				_config.Store();
				NotifyPropertyChanged();
			}
		}
		/// <summary>
		/// Read as seconds by the ShowSelected methods, which start playback this many seconds
		/// before a detection.
		/// </summary>
		public int Prebuffer
		{
			get { return _config.LoginCredentials.Prebuffer; }
			set
			{
				_config.LoginCredentials.Prebuffer = value;
				_config.Store();
				NotifyPropertyChanged();
			}
		}
		public string ConnectionUrl
		{
			get { return _config.LoginCredentials.URL; }
			set
			{
				_config.LoginCredentials.URL = value;
				_config.Store();
				NotifyPropertyChanged();
			}
		}

		public string ApiKey
		{
			get { return _config.LoginCredentials.ApiKey; }
			set
			{
				_config.LoginCredentials.ApiKey = value;
				_config.Store();
				NotifyPropertyChanged();
			}
		}


		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// CallerMemberName fills in the calling property's name. Setters that notify extra
		/// dependents pass those names explicitly.
		/// </summary>
		protected void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
		{
			if (PropertyChanged != null)
			{
				PropertyChanged.Invoke(this, new PropertyChangedEventArgs(propertyName));
			}
		}

		private readonly NLog.Logger _logger;
		private readonly IHelix6Service _helix6Service;
		private readonly IPelrarixPluginConfiguration _config;
		private readonly Core.Messaging.Events.IEventAggregator _eventAggregator;
		private readonly IOCCHostPlaybackController _OCCHostSetVideoPosition;
		private readonly IOCCHostOverlay _OCCHostOverlay;



		public PelrarixPluginModel(IPelrarixPluginConfiguration config, Core.Messaging.Events.IEventAggregator eventAggregator,
			IOCCHostPlaybackController OCCHostSetVideoPosition, IOCCHostOverlay OCCHostOverlay,
			IHelix6Service helix6service, Logger logger)
		{
			// Set before the handler is subscribed, while PropertyChanged is still null, so no
			// overlay call is made before _OCCHostOverlay is assigned.
			ShowImage = true;
			_logger = logger;
			_helix6Service = helix6service;
			_OCCHostSetVideoPosition = OCCHostSetVideoPosition;
			_OCCHostOverlay = OCCHostOverlay;
			_config = config;
			_eventAggregator = eventAggregator;
			// The converters receive the configuration through type-level members, so they see the
			// configuration of the most recently constructed model.
			ImageConverter.Model = config;
			PlateImageConverter.Model = config;
			PropertyChanged += PelrarixPluginModel_PropertyChanged;
			
		}
		/// <summary>
		/// Serialises UpdateLiveInfo, because live plate events can arrive concurrently.
		/// </summary>
		private object livelock = new object();
		/// <summary>
		/// The data-source id the host reports as currently shown, set by SetCurrentCamera. The
		/// seek methods compare against it to choose between seeking and switching source.
		/// </summary>
		private string _lastdsvid = "";
		private BackgroundWorker _worker;

		/// <summary>
		/// Only one worker runs at a time. A request made while it is busy is dropped and false is
		/// returned; otherwise a fresh BackgroundWorker is created for each run.
		/// </summary>
		private bool LaunchThread(DoWorkEventHandler function)
		{
			if (_worker != null && _worker.IsBusy)
				return false;

			_worker = new BackgroundWorker();
			_worker.DoWork += new DoWorkEventHandler(function);
			_worker.RunWorkerAsync();
			return true;
		}




		private void PelrarixPluginModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			try
			{
				if (e.PropertyName.Equals("ShowImage", StringComparison.InvariantCultureIgnoreCase) ||
				    e.PropertyName.Equals("SelectedTab", StringComparison.InvariantCultureIgnoreCase))
				{

					// The overlay anchors top-left at 100 when an image is shown or the Lists tab
					// is open, and bottom-left at 80 otherwise.
					if (ShowImage || SelectedTab == 1 /*Lists*/)
					{
						_OCCHostOverlay.SetOverlayAnchor(AnchorTypes.TopLeft, 100, 500, 500);
					}
					else
					{
						_OCCHostOverlay.SetOverlayAnchor(AnchorTypes.BottomLeft, 80, 500, 500);
					}

					// Both seek methods return false while ShowImage is true, so video only moves
					// in video mode.
					if (SelectedTab == 0)
					{
						ShowSelectedEntrance();
					}
					if (SelectedTab == 2)
					{
						ShowSelectedLiveEntrance();
					}
				}

				if (e.PropertyName.Equals("SelectedPlateLive", StringComparison.CurrentCultureIgnoreCase))
				{
					LiveComments = "";
					LiveDescription = "";

					// Status 0 passes this check, but details are fetched only for alarm plates.
					if (SelectedPlateLive != null && (SelectedPlateLive.IsAlarm || SelectedPlateLive.Status == 0))
					{
						var plate = SelectedPlateLive;

						if (plate.IsAlarm)
						{
							// Blocks on page 1 of a search across all lists for this plate number.
							// It then keeps only the entry whose LastDetection equals the plate's
							// TakenOn exactly.
							var ges = _helix6Service.GetListItem(0, plate.PlateNumber, 1)
								.GetAwaiter().GetResult();

							var listItem = (ges.Records)
								.Where(x => x.LastDetection.HasValue && SelectedPlateLive.TakenOn == x.LastDetection.GetValueOrDefault())
								.FirstOrDefault();
							if (listItem != null)
							{
								LiveDescription = listItem.Description;
								LiveComments = listItem.Comments;

							}

						}
					}
				}
			}
			catch (Exception er)
			{
				_logger.Error(er, "Error on property change.");
			}


		}


		public void DoSearch()
		{
			LaunchThread(DoSearch);
		}

		/// <summary>
		/// Runs on the worker thread.
		/// </summary>
		private void DoSearch(object sender, DoWorkEventArgs eve)
		{
			try
			{
				if (Cameras.Count == 0)
				{
					_logger.Error("No available sources");
					PageNumber = "";
					Plates = null;
					TotalPages = "";
					TotalRecords = "No records found";
					return;
				}
				// Camera Id 0 is the "All" entry inserted at login, so dsv stays 0 and no camera
				// filter is applied.
				var dsv = 0;
				if (SelectedCamera != null && SelectedCamera.Id != 0)
				{
					dsv = SelectedCamera.Helix6Id;
				}

				var pagenumber = 1;
				// TryParse writes 0 on failure, so an empty PageNumber sends page 0, and the range
				// check below then re-queries page 1.
				int.TryParse(PageNumber, out pagenumber);
				var plateNumber = PlateNumber.ToUpperInvariant();
				var task = _helix6Service.GetPlates(dsv, DateFrom, DateTo, plateNumber, pagenumber, AlarmOption, AuthOption);
				var result = task.GetAwaiter().GetResult();

				// Page count is total divided by page size, rounded up. For example, 45 records at
				// 20 per page gives 3 pages, so a returned Page of 5 is refetched as page 1.
				var tp = Math.Ceiling((1.0 * result.TotalRecords) / result.PageSize);
				if (result.TotalRecords == 0)
				{
					PageNumber = "";
					Plates = null;
					TotalPages = "";
					TotalRecords = "No records found";
					return;
				}

				if (result.Page > tp || result.Page <= 0)
				{
					result = _helix6Service.GetPlates(dsv, DateFrom, DateTo, plateNumber, 1, AlarmOption, AuthOption).GetAwaiter().GetResult();
				}
				Plates = result.Records;
				PageNumber = result.Page.ToString();
				TotalPages = (Math.Ceiling((1.0 * result.TotalRecords) / result.PageSize)).ToString();
				if (result.TotalRecords == 1)
					TotalRecords = result.TotalRecords + " record found";
				else
					TotalRecords = result.TotalRecords + " records found";
			}
			catch (Exception er)
			{
				_logger.Error(er, "Exception");
			}

		}

		public void GoPreviousPage()
		{
			// The busy check comes first, so PageNumber never changes for a search that would then
			// be dropped.
			if (_worker != null && _worker.IsBusy)
				return;
			if (Plates == null || Plates.Count == 0)
				return;
			var page = 2;
			// The initial 2 is overwritten by TryParse, and non-numeric text aborts. From "1" the
			// page becomes 0 and is clamped back to 1, so the same page reloads.
			if (!Int32.TryParse(PageNumber, out page))
				return;
			page--;
			if (page <= 0)
				page = 1;
			PageNumber = page.ToString();
			LaunchThread(DoSearch);
		}

		public void GoNextPage()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (Plates == null || Plates.Count == 0)
				return;
			var page = 0;
			var totals = 0;
			if (!int.TryParse(TotalPages, out totals))
				return;
			if (!Int32.TryParse(PageNumber, out page))
				return;
			page++;
			if (page <= 0)
				page = 1;
			// Clamped to the last page, so at 3 of 3 the page goes to 4, returns to 3 and reloads.
			if (page > totals)
				page = totals;
			PageNumber = page.ToString();
			LaunchThread(DoSearch);
		}

		public void GoFirstPage()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (Plates == null || Plates.Count == 0)
				return;
			PageNumber = "1";
			LaunchThread(DoSearch);
		}

		public void GoLastPage()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (Plates == null || Plates.Count == 0)
				return;
			var page = 0;
			if (!int.TryParse(TotalPages, out page))
				return;
			PageNumber = page.ToString();
			LaunchThread(DoSearch);
		}

		public bool ShowSelectedEntrance()
		{
			if (ShowImage)
				return false;
			if (SelectedPlate == null)
				return false;
			// Several cameras can share one Helix6Id. If the selected camera's EvroNorId is among
			// them, that one is preferred over the first match.
			var all = Cameras.Where(c => c.Helix6Id.Equals(SelectedPlate.CameraId));
			var cam = all.FirstOrDefault();
			if (SelectedCamera != null)
			{
				if (all.Any(x => x.EvroNorId.Equals(SelectedCamera.EvroNorId, StringComparison.CurrentCultureIgnoreCase)))
				{
					cam = all.Where(x => x.EvroNorId.Equals(SelectedCamera.EvroNorId, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault();
				}
			}
			if (cam == null)
				return false;
			var dtto = SelectedPlate.TakenOn;
			// The start time is TakenOn minus Prebuffer seconds. For example, a plate at 10:00:30
			// with Prebuffer 10 plays from 10:00:20.
			var toff = new TimeSpan(0, 0, _config.LoginCredentials.Prebuffer);
			dtto = dtto.Subtract(toff);
			// If the host already shows this source, only seek; otherwise switch the on-screen
			// source to that camera at the same time.
			if (cam.EvroNorId.Equals(_lastdsvid, StringComparison.InvariantCultureIgnoreCase))
				_OCCHostSetVideoPosition.Seek(dtto);
			else
				_OCCHostSetVideoPosition.SetOnScreenDataSource(cam.EvroNorId, dtto);

			return true;
		}

		public bool ShowSelectedLiveEntrance()
		{
			if (ShowImage)
				return false;
			// Uses the clicked row, not the SelectedPlateLive fallback, so nothing plays until a
			// live row is chosen. The first camera with the plate's CameraId is used.
			if (SelectedPlateLiveTable == null)
				return false;
			var cam = Cameras.Where(c => c.Helix6Id.Equals(SelectedPlateLiveTable.CameraId)).FirstOrDefault();
			if (cam == null)
				return false;
			var dtto = SelectedPlateLiveTable.TakenOn;
			var toff = new TimeSpan(0, 0, _config.LoginCredentials.Prebuffer);
			dtto = dtto.Subtract(toff);
			if (cam.EvroNorId.Equals(_lastdsvid, StringComparison.InvariantCultureIgnoreCase))
				_OCCHostSetVideoPosition.Seek(dtto);
			else
				_OCCHostSetVideoPosition.SetOnScreenDataSource(cam.EvroNorId, dtto);

			return true;
		}

		public void DoSearchList()
		{
			LaunchThread(DoSearchList);
		}

		private void DoSearchList(object sender, DoWorkEventArgs eve)
		{
			try
			{
				if (Lists.Count == 0)
				{
					_logger.Error("No available sources");
					PageNumberList = "";
					ListItems = null;
					TotalPagesList = "";
					TotalRecordsList = "No records found";
					return;
				}
				var sl = 0;
				if (SelectedList != null)
				{
					sl = SelectedList.Id;
				}

				var pagenumber = 1;
				// As in DoSearch, a non-numeric PageNumberList becomes page 0 and is refetched as
				// page 1. The plate text is sent without upper-casing here.
				int.TryParse(PageNumberList, out pagenumber);
				var plateNumber = PlateNumber;
				var task = _helix6Service.GetListItem(sl, plateNumber, pagenumber);
				var result = task.GetAwaiter().GetResult();

				var tp = Math.Ceiling((1.0 * result.TotalRecords) / result.PageSize);
				if (result.TotalRecords == 0)
				{
					PageNumberList = "";
					ListItems = null;
					TotalPagesList = "";
					TotalRecordsList = "No records found";
					return;
				}

				if (result.Page > tp || result.Page <= 0)
				{
					result = _helix6Service.GetListItem(sl, plateNumber, 1).GetAwaiter().GetResult();
				}
				ListItems = result.Records;
				PageNumberList = result.Page.ToString();
				TotalPagesList = (Math.Ceiling((1.0 * result.TotalRecords) / result.PageSize)).ToString();
				if (result.TotalRecords == 1)
					TotalRecordsList = result.TotalRecords + " record found";
				else
					TotalRecordsList = result.TotalRecords + " records found";
			}
			catch (Exception er)
			{
				_logger.Error(er, "Exception");
			}

		}

		public void GoPreviousPageList()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (ListItems == null || ListItems.Count == 0)
				return;
			var page = 2;
			if (!Int32.TryParse(PageNumberList, out page))
				return;
			page--;
			if (page <= 0)
				page = 1;
			PageNumberList = page.ToString();
			LaunchThread(DoSearchList);
		}

		public void GoNextPageList()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (ListItems == null || ListItems.Count == 0)
				return;
			var page = 0;
			var totals = 0;
			if (!int.TryParse(TotalPagesList, out totals))
				return;
			if (!Int32.TryParse(PageNumberList, out page))
				return;
			page++;
			if (page <= 0)
				page = 1;
			if (page > totals)
				page = totals;
			PageNumberList = page.ToString();
			LaunchThread(DoSearchList);
		}

		public void GoFirstPageList()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (ListItems == null || ListItems.Count == 0)
				return;
			PageNumberList = "1";
			LaunchThread(DoSearchList);
		}

		public void GoLastPageList()
		{
			if (_worker != null && _worker.IsBusy)
				return;
			if (ListItems == null || ListItems.Count == 0)
				return;
			var page = 0;
			if (!int.TryParse(TotalPagesList, out page))
				return;
			PageNumberList = page.ToString();
			LaunchThread(DoSearchList);
		}

		/// <summary>
		/// A null item returns true without calling the service. After a save attempt the list
		/// search is always relaunched, but that relaunch is dropped if the worker is busy.
		/// </summary>
		private bool SaveItem(ListItemResource item)
		{
			var res = true;
			if (item != null)
			{
				var task = _helix6Service.SaveItem(item);
				var result = task.GetAwaiter().GetResult();
				if (!result)
				{
					MessageBox.Show("Error saving modifications");
					res = false;
				}
				DoSearchList();
			}
			return res;
		}

		public void SaveNewItem()
		{

			if (SelectedList == null || NewItem == null)
				return;
			// The template is bound to the chosen list with Id 0 for the save, then reset so the
			// reused NewItem is left unassigned.
			NewItem.ListId = SelectedList.Id;
			NewItem.Id = 0;
			SaveItem(NewItem);
			NewItem.ListId = 0;
			NewItem.Id = 0;
		}

		public void SaveSelectedItem()
		{
			SaveItem(SelectedItem);
		}

		/// <summary>
		/// Blocks on the delete call, reports a false result in a message box, and then refreshes
		/// the list page either way.
		/// </summary>
		public void DeleteSelecteditem()
		{

			if (SelectedItem != null)
			{
				var task = _helix6Service.DeleteItem(SelectedItem);
				var result = task.GetAwaiter().GetResult();
				if (!result)
				{
					MessageBox.Show("Error deleting item");
				}
				DoSearchList();
			}
		}

		private System.Threading.Tasks.Task UpdateLiveInfo(PlateResource plate)
		{
			if (plate == null)
				return System.Threading.Tasks.Task.FromResult(0);
			// Plates from other cameras are ignored unless no camera is selected or the "All"
			// entry, Id 0, is selected.
			if (SelectedCamera != null)
				if (SelectedCamera.Id != 0)
					if (plate.CameraId != SelectedCamera.Helix6Id)
						return System.Threading.Tasks.Task.FromResult(0);
			lock (livelock)
			{
				if (PlatesLive == null)
					PlatesLive = new List<PlateResource>();

				// Works on a copy and assigns a new list, so PropertyChanged fires and readers
				// never see a half-edited list.
				var lstCopy = new List<PlateResource>();
				lstCopy.AddRange(PlatesLive);
				//Remove the plate if it is already there and shift the rest
				lstCopy.RemoveAll(x => x.Id == plate.Id);
				// Caps the list at 100 entries. The list is kept newest-first, so the last entry
				// removed is the oldest. At 100 entries a new Id drops one and inserts one,
				// staying at 100.
				if (lstCopy.Count >= 100)
					lstCopy.RemoveAt(lstCopy.Count - 1);

				lstCopy.Insert(0, plate);
				// The re-sort places an updated plate according to its TakenOn rather than always
				// at the top.
				PlatesLive = lstCopy.OrderByDescending(x => x.TakenOn).ToList();
			}
			return System.Threading.Tasks.Task.FromResult(0);
		}

		public System.Threading.Tasks.Task HandleAsync(NewPlateEvent newEvent)
		{
			return UpdateLiveInfo(newEvent.Plate);
		}

		/// <summary>
		/// Updates follow the same path as new plates; RemoveAll on Id makes the new version
		/// replace the old one.
		/// </summary>
		public System.Threading.Tasks.Task HandleAsync(UpdatePlateEvent newEvent)
		{
			return UpdateLiveInfo(newEvent.Plate);
		}

		public void Handle(SignalRConnectedEvent message)
		{
			SignalRConnected = true;
		}

		public void Handle(SignalRDisconnectedEvent message)
		{
			SignalRConnected = false;

		}

		/// <summary>
		/// ConfigureAwait(false) lets the rest of this handler, including the property setters, run
		/// on a thread-pool thread.
		/// </summary>
		public async System.Threading.Tasks.Task HandleAsync(ValidLoginCredentialEvent message)
		{
			var vxlist = await _helix6Service.GetCameras().ConfigureAwait(false);
			// The "All" pseudo-camera has Id 0, which the search and live filters treat as no
			// camera filter.
			vxlist.Insert(0, new VxCameraResource { FriendlyName = "All", Id = 0, EvroNorId = "", Helix6Id = 0, PlateReaderId = 0 });
			Cameras = vxlist;
			var tlist = await _helix6Service.GetLists().ConfigureAwait(false);
			tlist.Add(new PlateListResource() { Id = -1, Name = "All lists", Type = ListType.All });
			// The -1 "All lists" entry sorts ahead of every list with a non-negative Id.
			Lists = tlist.OrderBy(l => l.Id).ToList();
			Whitelists = tlist.Where(l => l.Type == ListType.Whitelist).ToList();

			// The saved whitelist Id is restored when it still exists; otherwise the first
			// whitelist is used, or null if there are none. The setter then stores that choice
			// back to the configuration.
			if (_config.LoginCredentials.Whitelist > 0)
			{
				if (tlist.Any(l => l.Type == ListType.Whitelist && l.Id == _config.LoginCredentials.Whitelist))
				{
					SelectedWhitelist = Whitelists.Where(l => l.Id == _config.LoginCredentials.Whitelist).FirstOrDefault();
				}
				else
				{
					SelectedWhitelist = Whitelists.FirstOrDefault();
				}
			}
			else
			{
				SelectedWhitelist = Whitelists.FirstOrDefault();
			}

			Blacklists = tlist.Where(l => l.Type == ListType.Blacklist).ToList();

			if (_config.LoginCredentials.Blacklist > 0)
			{
				if (tlist.Any(l => l.Type == ListType.Blacklist && l.Id == _config.LoginCredentials.Blacklist))
				{
					SelectedBlacklist = Blacklists.Where(l => l.Id == _config.LoginCredentials.Blacklist).FirstOrDefault();
				}
				else
				{
					SelectedBlacklist = Blacklists.FirstOrDefault();
				}
			}
			else
			{
				SelectedBlacklist = Blacklists.FirstOrDefault();
			}

			// Tells bindings to re-read the configuration-backed connection fields.
			NotifyPropertyChanged("ConnectionUrl");
			NotifyPropertyChanged("ApiKey");
		}

		/// <summary>
		/// Called with the source id the host is showing, so the seek methods know when a plain
		/// Seek is enough.
		/// </summary>
		public void SetCurrentCamera(string v)
		{
			_lastdsvid = v;
		}

		public void AddSelectedToList(PlateListResource selectList, PlateResource plate)
		{

			// An Id of 0 is rejected. Callers pass SelectedBlacklist or SelectedWhitelist, which
			// hold only positive Ids or null.
			if (selectList == null || selectList.Id == 0)
			{
				MessageBox.Show("Please select a default list first", @"Error", MessageBoxButton.OK, MessageBoxImage.Error);
				return;
			}

			if (plate == null)
				return;
			// The entry is active from now until now plus Listtime hours; Listtime 24 gives one
			// day. Id 0 is used for a new entry, as in SaveNewItem.
			var listItemResource = new ListItemResource
			{
				ActiveFrom = DateTime.UtcNow,
				ActiveUntil = DateTime.UtcNow.AddHours(_config.LoginCredentials.Listtime),
				Comments = $"Vehicle added on {DateTime.Now}",
				Description = $"Vehicle added on {DateTime.Now}",
				Id = 0,
				ListId = selectList.Id,
				Plate = plate.PlateNumber,
			};
			// The success message appears only when SaveItem returns true. A failed save already
			// showed its own error.
			if (SaveItem(listItemResource))
			{
				MessageBox.Show($"Plate {listItemResource.Plate} added to the list {selectList.Name}");
			}

		}

		public void AddSelectedToBlacklist(bool live)
		{
			// For a live request SelectedPlateLive is used, which falls back to the newest live
			// plate when no row was clicked.
			AddSelectedToList(SelectedBlacklist, live ? SelectedPlateLive : SelectedPlate);
		}

		public void AddSelectedToWhitelist(bool live)
		{
			AddSelectedToList(SelectedWhitelist, live ? SelectedPlateLive : SelectedPlate);
		}
	}
}
