using System;
using System.Runtime.InteropServices;
using System.Windows;
using Point = System.Drawing.Point;
using Rectangle = System.Drawing.Rectangle;
using Size = System.Drawing.Size;

// ReSharper disable once CheckNamespace
namespace Fdt.FrameComponent.Utilities {
	/// <summary>
	/// WPF UI 의 픽셀과 디바이스 독립 픽셀 범위 간 변환 관련 유틸리티 기능을 제공합니다.
	/// </summary>
	public static class GuiConverter {
		/// <summary>
		/// X-DPI 수치입니다.
		/// </summary>
		private static readonly double _dpiScaleX;

		/// <summary>
		/// Y-DPI 수치입니다.
		/// </summary>
		private static readonly double _dpiScaleY;

		[DllImport("gdi32.dll")]
		private static extern int GetDeviceCaps(IntPtr hdc, int nIndex);

		[DllImport("user32.dll")]
		public static extern bool IsProcessDPIAware();

		/// <summary>
		/// <see cref="GuiConverter"/>의 정적 생성자
		/// </summary>
		static GuiConverter() {
			// The scales are read once per process. A DPI change after the first use is not seen,
			// and a process that is not DPI aware keeps a 1:1 scale.
			var isAwared = IsProcessDPIAware();
			if (isAwared) {
				var dpiScale = GetDpiScale();
				_dpiScaleX = dpiScale.X;
				_dpiScaleY = dpiScale.Y;
			} else {
				_dpiScaleX = 1;
				_dpiScaleY = 1;
			}
		}

		/// <summary>
		/// 디스플레이 장치 종류 -> Windows API 에서 사용합니다.
		/// </summary>
		private enum DeviceCap {
			/// <summary>
			/// Horizontal width in pixels
			/// </summary>
			HORZRES = 8,

			/// <summary>
			/// Vertical height in pixels
			/// </summary>
			VERTRES = 10,

			/// <summary>
			/// Logical pixels inch in X
			/// </summary>
			LOGPIXELSX = 88,

			/// <summary>
			/// Logical pixels inch in Y
			/// </summary>
			LOGPIXELSY = 90,

			/// <summary>
			/// Number of pixels in Y
			/// </summary>
			DESKTOPVERTRES = 117,

			/// <summary>
			/// Number of pixels in X
			/// </summary>
			DESKTOPHORZRES = 118,
		}

		/// <summary>
		/// Point의 디바이스 독립 픽셀(DIP) 값을 픽셀 데이터로 변환합니다.
		/// </summary>
		/// <param name="point">DIP 포인트</param>
		/// <returns>픽셀 포인트</returns>
		public static Point DipToPixel(this System.Windows.Point point) {
			return new Point(DipToPixelX(point.X), DipToPixelY(point.Y));
		}

		/// <summary>
		/// Size의 디바이스 독립 픽셀(DIP) 값을 픽셀 데이터로 변환합니다.
		/// </summary>
		/// <param name="size">DIP 크기</param>
		/// <returns>픽셀 크기</returns>
		public static Size DipToPixel(this System.Windows.Size size) {
			return new Size(DipToPixelX(size.Width), DipToPixelY(size.Height));
		}

		/// <summary>
		/// Rectangle의 픽셀 데이터를 디바이스 독립 픽셀(DIP) 값으로 변환합니다.
		/// </summary>
		/// <param name="rect">픽셀 사각형</param>
		/// <returns>DIP 사각형</returns>
		public static Rect PixelToDip(this Rectangle rect) {
			return new Rect(PixelToDip(rect.Location), PixelToDip(rect.Size));
		}

		/// <summary>
		/// Point의 픽셀 데이터를 DIP 값으로 변환합니다.
		/// </summary>
		/// <param name="point">픽셀 포인트</param>
		/// <returns>DIP 포인트</returns>
		public static System.Windows.Point PixelToDip(this Point point) {
			return new System.Windows.Point(PixelToDipX(point.X), PixelToDipY(point.Y));
		}

		/// <summary>
		/// Size의 픽셀 데이터를 DIP 값으로 변환합니다.
		/// </summary>
		/// <param name="size">픽셀 크기</param>
		/// <returns>DIP 크기</returns>
		public static System.Windows.Size PixelToDip(this Size size) {
			return new System.Windows.Size(
				PixelToDipX(size.Width),
				PixelToDipY(size.Height));
		}

		/// <summary>
		/// 디스플레이 장치의 DPI 설정 값을 가져옵니다.
		/// </summary>
		/// <returns>각 X,Y -DPI 설정 수치</returns>
		private static Vector GetDpiScale() {
			var deviceCapsScale = GetDpiScaleFromDeviceCaps();
			var systemParametersScale = GetDpiScaleFromSystemParameters();
			// The larger of the two readings wins for each axis, so a source that fails and
			// reports 0 does not pull the scale down.
			return new Vector(Math.Max(deviceCapsScale.X, systemParametersScale.X), Math.Max(deviceCapsScale.Y, systemParametersScale.Y));
		}

		/// <summary>
		/// WPF 용 DPI 설정을 읽어옵니다.
		/// </summary>
		/// <returns>각 X,Y -DPI 설정 수치</returns>
		private static Vector GetDpiScaleFromSystemParameters() {
			double x = 0;
			var dpiProperty = typeof(SystemParameters).GetProperty("Dpi",
				System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static);
			if (dpiProperty != null) {
				// The property is internal to WPF and found by reflection. If it is missing, x
				// stays 0, and GetDpiScale's Math.Max then falls back to the device caps value.
				var dpi = (int)dpiProperty.GetValue(null, null);
				x = dpi / 96f;
			}
			double y = x;
			dpiProperty = typeof(SystemParameters).GetProperty("DpiX",
				System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static);
			if (dpiProperty != null) {
				var dpiX = (int)dpiProperty.GetValue(null, null);
				y = dpiX / 96f;
			}
			// Arguments are (y, x). With equal X and Y DPI this makes no difference. Example: 144
			// DPI gives 144 / 96 = 1.5 on both axes.
			return new Vector(y, x);
		}

		/// <summary>
		/// 디바이스 장치로부터 DPI 설정 값을 가져옵니다.
		/// </summary>
		/// <returns>각 X,Y -DPI 설정 수치</returns>
		private static Vector GetDpiScaleFromDeviceCaps() {
			// A null window handle gives the whole-screen device context.
			using (var g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)) {
				var desktop = g.GetHdc();
				var scalingFactorX = GetScalingFactorX(desktop);
				var scalingFactorY = GetScalingFactorY(desktop);
				return new Vector(scalingFactorX, scalingFactorY);
			}
		}

		/// <summary>
		/// 디바이스 장치로부터 X-DPI 설정 값을 가져옵니다.
		/// </summary>
		/// <param name="desktop">디스플레이 핸들</param>
		/// <returns>X-DPI 설정 수치</returns>
		private static double GetScalingFactorX(IntPtr desktop) {
			// ReSharper disable InconsistentNaming
			var LogicalScreenHeight = GetDeviceCaps(desktop, (int)DeviceCap.HORZRES);
			// Despite the variable names, these are horizontal values. The physical width is
			// divided by the logical width. Example: 2880 / 1920 = 1.5.
			var PhysicalScreenHeight = GetDeviceCaps(desktop, (int)DeviceCap.DESKTOPHORZRES);

			// ReSharper restore InconsistentNaming
			return PhysicalScreenHeight / (double)LogicalScreenHeight;
		}

		/// <summary>
		/// 디바이스 장치로부터 Y-DPI 설정 값을 가져옵니다.
		/// </summary>
		/// <param name="desktop">디스플레이 핸들</param>
		/// <returns>Y-DPI 설정 수치</returns>
		private static double GetScalingFactorY(IntPtr desktop) {
			// ReSharper disable InconsistentNaming
			var LogicalScreenHeight = GetDeviceCaps(desktop, (int)DeviceCap.VERTRES);
			// A zero logical height gives infinity or NaN, and the Math.Max in GetDpiScale does
			// not guard against that.
			var PhysicalScreenHeight = GetDeviceCaps(desktop, (int)DeviceCap.DESKTOPVERTRES);

			// ReSharper restore InconsistentNaming
			return PhysicalScreenHeight / (double)LogicalScreenHeight;
		}

		/// <summary>
		/// DIP 값을 픽셀 X 값으로 변환합니다.
		/// </summary>
		/// <param name="pos">DIP 값</param>
		/// <returns>픽셀 X 값</returns>
		private static int DipToPixelX(double pos) {
			// Convert.ToInt32 rounds half to even, so at scale 1.5, 5 DIP gives 7.5, which becomes
			// 8, while 3 DIP gives 4.5, which becomes 4.
			return Convert.ToInt32(pos * _dpiScaleX);
		}

		/// <summary>
		/// DIP 값을 픽셀 Y 값으로 변환합니다.
		/// </summary>
		/// <param name="pos">DIP 값</param>
		/// <returns>픽셀 Y 값</returns>
		private static int DipToPixelY(double pos) {
			return Convert.ToInt32(pos * _dpiScaleY);
		}

		/// <summary>
		/// 픽셀 X 값을 DIP 값으로 변환합니다.
		/// </summary>
		/// <param name="pos">픽셀 X 값</param>
		/// <returns>DIP 값</returns>
		private static double PixelToDipX(int pos) {
			// The result is rounded to a whole number even though the return type is double, so at
			// scale 1.5, 5 px gives 3.33, which becomes 3.0. A round trip need not return the
			// starting value.
			return Convert.ToInt32(pos / _dpiScaleX);
		}

		/// <summary>
		/// 픽셀 Y 값을 DIP 값으로 변환합니다.
		/// </summary>
		/// <param name="pos">픽셀 Y 값</param>
		/// <returns>DIP 값</returns>
		private static double PixelToDipY(int pos) {
			return Convert.ToInt32(pos / _dpiScaleY);
		}
	}
}
