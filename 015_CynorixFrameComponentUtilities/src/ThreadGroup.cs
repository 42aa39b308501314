using System;
using System.Collections.Generic;
using System.Threading;

// ReSharper disable once CheckNamespace
namespace Fdt.FrameComponent.Utilities {
	/// <summary>
	/// <see cref="ThreadPool"/> 개체당 최대 스레드를 고정시키기 위한 Wapper 클래스입니다.
	/// </summary>
	public class ThreadGroup : IDisposable {
		/// <summary>
		/// _workitems 인스턴스에 대한 동기화 개체 입니다.
		/// </summary>
		private readonly object _workItemsLock;

		/// <summary>
		/// <see cref="ThreadGroup.WorkItem"/> 를 관리하는 queue 입니다.
		/// </summary>
		private readonly Queue<WorkItem> _workitems;

		private readonly AutoResetEvent _newItemEvent;
		private readonly EventArray _threadEvents;
		private bool _run;
		private Thread _coordinatorThread;


		/// <summary>
		/// 지정된 스레드 그룹 이름과 최대 스레드 수로 <see cref="ThreadGroup"/> 클래스 인스턴스를 생성합니다.
		/// </summary>
		/// <param name="groupName">스레드 그룹 이름</param>
		/// <param name="maxWorkerThreadCount">최대 허용 스레드 수. 인자 입력이 없거나 0이면 CPU 코어 수</param>
		public ThreadGroup(string groupName, int maxWorkerThreadCount = 0) {
			var procCount = Environment.ProcessorCount;
			var maxThreadCount = maxWorkerThreadCount != 0 ? maxWorkerThreadCount : procCount;
			// 최소 4개
			maxThreadCount = Math.Max(maxThreadCount, 4);

			_workItemsLock = new object();
			_workitems = new Queue<WorkItem>();
			_newItemEvent = new AutoResetEvent(false);
			_threadEvents = new EventArray(maxThreadCount);

			_run = true;

			// This is a foreground thread, so the process cannot exit until Dispose stops the
			// coordinator.
			_coordinatorThread = new Thread(CoordinatorThread) {
				Name = $"Coordinator Thread for [ThreadGroup-{groupName}]",
				IsBackground = false
			};
			_coordinatorThread.Start();
		}

		/// <summary>
		/// 모든 리소스를 해제합니다.
		/// </summary>
		public void Dispose() {
			// 중복 시도 시 무시합니다.
			if (_run == false) {
				return;
			}
			_run = false;
			// Wakes a coordinator that is waiting for new work, so that it can see _run is false
			// and leave its loop.
			_newItemEvent.Set();
			// Join returns only after the coordinator's WaitAll, so running jobs are finished
			// before their events are closed below.
			_coordinatorThread.Join(); // 쓰레드 종료를 기다림
			_coordinatorThread = null;

			_threadEvents.Dispose();
			lock (_workItemsLock) {
				_workitems.Clear();
			}
			_newItemEvent.Close();
		}

		/// <summary>
		/// 작업 항목을 큐에 등록하여 워커 스레드에서 실행되도록 합니다.
		/// </summary>
		/// <returns>큐에 지정되면 true, 그렇지 않으면 false입니다.</returns>
		/// <param name="callback">워커 스레드에서 완료하게 될 WaitCallback 입니다.</param>
		/// <param name="state">해당 스레드에 대해 게시할 개체입니다. 여기에는 null이 할당될 수 있습니다.</param>
		public bool QueueUserWorkItem(WaitCallback callback, object state) {
			var workitem = new WorkItem(callback, state);
			QueueWorkItem(workitem);
			// Always returns true, even after Dispose. Items queued then are never run.
			return true;
		}

		private void CoordinatorThread() {
			while (_run) {
				WorkItem workitem = null;
				lock (_workItemsLock) {
					if (_workitems.Count != 0) {
						workitem = _workitems.Dequeue();
					}
				}
				if (workitem == null) {
					//there are no jobs for us to be done. We'll wait until there is some work to do
					_newItemEvent.WaitOne(); //wait untill new item is added
					continue;
				}
				// Blocks until a slot is free, which is what limits the number of parallel jobs to
				// the event count.
				workitem.ExecuterIndex = _threadEvents.RequestEvent();
				ThreadPool.QueueUserWorkItem(WorkItemWrapper, workitem);
			}
			// 모든 스레드가 끝날 때까지 대기
			_threadEvents.WaitAll();
		}

		private void QueueWorkItem(WorkItem workitem) {
			// 작업 항목과 이벤트는 스레드 안전 합니다.
			lock (_workItemsLock) {
				_workitems.Enqueue(workitem);
				//signal the coordinator that a new item has come
				_newItemEvent.Set();
			}
		}

		private void WorkItemWrapper(object state) {
			var workitem = (WorkItem)state;
			try {
				workitem.Execute();
			}
			finally {
				// If the callback throws, the slot is still released. In a pool thread the exception
				// also ends the process, since .NET 2.0.
				_threadEvents.ReleaseEvent(workitem.ExecuterIndex);
			}
		}




		#region Nested type: WorkItem

		/// <summary>
		/// 작업 항목을 나타냅니다.
		/// </summary>
		private class WorkItem {
			private readonly WaitCallback _callback;
			private readonly object _state;

			/// <summary>
			/// 작업을 실행하는 이벤트 배열 인덱스
			/// </summary>
			private int _executerIndex;


			/// <summary>
			/// <see cref="WorkItem"/> 생성자 입니다.
			/// </summary>
			/// <param name="callback">워커 스레드가 호출할 콜백 대리자</param>
			/// <param name="state">해당 스레드에 대해 게시할 개체</param>
			public WorkItem(WaitCallback callback, object state) {
				_callback = callback;
				_state = state;
				_executerIndex = -1;
			}

			public int ExecuterIndex {
				get => _executerIndex;
				set {
					// The index can be set only once, so a work item cannot be dispatched twice.
					if (_executerIndex != -1) {
						throw new InvalidOperationException("The ExecuterIndex has already been initialized.");
					}
					_executerIndex = value;
				}
			}



			public void Execute() {
				_callback(_state);
			}
		}

		#endregion
	}
}
