using System;
using System.Diagnostics.CodeAnalysis;
using System.Threading;

// ReSharper disable once CheckNamespace
namespace Fdt.FrameComponent.Utilities {
	/// <summary>
	/// <see cref="ThreadGroup"/> 에서 사용되는 Event 컨테이너입니다.
	/// </summary>
	public class EventArray : IDisposable {
		/// <summary>
		/// 이벤트 배열의 이벤트 개수입니다.
		/// </summary>
		private readonly int _eventCount;

		/// <summary>
		/// 이벤트 개체의 배열입니다.
		/// </summary>
		private readonly EventWaitHandle[] _events;

		/// <summary>
		/// EventArray 개체를 초기화합니다.
		/// </summary>
		/// <param name="size">이벤트 개수</param>
		public EventArray(int size) {
			_eventCount = size;
			_events = new EventWaitHandle[_eventCount];
			for (var i = 0; i < _eventCount; i++) {
				// Every event starts signaled, so each slot is free at creation. WaitAll then
				// returns at once while no work is running.
				_events[i] = new AutoResetEvent(true);
			}
		}

		/// <summary>
		/// 사용된 모든 리소스를 해제합니다.
		/// </summary>
		public void Dispose() {
			var count = _eventCount;
			for (var i = 0; i < count; i++) {
				// Events are closed but not nulled, so any call after Dispose fails on a closed
				// handle.
				_events[i].Close();
			}
		}

		/// <summary>
		/// 지정한 배열 모든 요소가 신호를 받을 때까지 현재 스레드를 차단합니다. 
		/// 스레드가 종료되지 않고 대기 상태가 종료됩니다.
		/// </summary>
		/// <param name="millisecondsTimeout">대기 시간(-1인 경우 시간 제한 없음)</param>
		/// <returns>true(모두 신호를 받은 경우), false(한 개 이상 연기된 경우)</returns>
		public bool WaitAll(int millisecondsTimeout = -1) {
			// WaitHandle.WaitAll accepts at most 64 handles, so a size above 64 throws here and in
			// RequestEvent.
			var signaled = WaitHandle.WaitAll(_events, millisecondsTimeout);
			if (signaled) {
				for (var i = 0; i < _eventCount; i++) {
					_events[i].Set();
				}
			}
			return signaled;
		}

		/// <summary>
		/// 지정한 이벤트를 신호를 보냅니다.
		/// </summary>
		/// <param name="index">이벤트 배열 인덱스</param>
		public void SetEvent(int index) {
			_events[index].Set();
		}

		/// <summary>
		/// 지정 이벤트를 획득할 때까지 스레드가 차단됩니다.
		/// </summary>
		/// <remarks>
		/// 신호가 감지된 후 ReleaseEvent 메서드를 통해 이벤트를 놓아주지 않으면 
		/// 다른 스레드에서 같은 함수를 호출하여도 차단된 상태로 유지됩니다.
		/// </remarks>
		/// <param name="millisecondsTimeout">대기 시간</param>
		/// <returns>이벤트 배열 인덱스</returns>
		public int RequestEvent(int millisecondsTimeout = -1) {
			// The auto-reset event is cleared by this wait, so the returned index stays taken
			// until ReleaseEvent is called. On timeout, the result is WaitHandle.WaitTimeout, not
			// an index.
			return WaitHandle.WaitAny(_events, millisecondsTimeout);
		}

		/// <summary>
		/// 지정한 이벤트 배열 인덱스 이벤트를 놓아줍니다.
		/// </summary>
		/// <param name="index">이벤트 배열 인덱스</param>
		public void ReleaseEvent(int index) {
			// Same call as SetEvent. The separate name marks that this is the end of a slot taken
			// through RequestEvent.
			_events[index].Set();
		}
	}
}
