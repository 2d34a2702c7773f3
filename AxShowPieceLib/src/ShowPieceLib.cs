/*
 * Declares the COM dispatch interfaces used to drive the imaging control. One interface covers
 * preview start and stop, capture and saving, zoom, rotation, drawing, resolution choice and
 * picture settings, and the other is an event interface with no members. Both are dispatch-only,
 * so each call goes through IDispatch with the member's DispId rather than a vtable slot. The Guid
 * is what a cast to the interface asks the COM object for.
 */
namespace ShowPieceLib
{
    using System.Runtime.InteropServices;

    // The control's type library, as its import gives it: the dispatch interface the wrapper
    // forwards to, and the event interface.
    // The real interface and dispatch ids are not known here; the Guids and DispIds below are placeholders.

    [ComImport]
    [Guid("5d0c8a61-3f2e-4b8a-9c11-7e2f5a4b6d01")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DShowPiece
    {
        /// <summary>
        /// The DispId, not the method's name or position, picks the control member that runs, so
        /// changing one sends the call to a different member.
        /// </summary>
        [DispId(1)]
        int GetCurrentSaturation();
        [DispId(2)]
        int GetDefaultSaturation();
        [DispId(3)]
        int SetAutoExposure(int flag);
        [DispId(4)]
        int FrozenVideo(int isFrozen);
        [DispId(5)]
        void AboutBox();
        [DispId(6)]
        int StartPreview(int camIndex);
        [DispId(7)]
        void BestSize();
        [DispId(8)]
        int GetResolutionCount(int camIndex);
        [DispId(9)]
        int StopPreview();
        [DispId(10)]
        int SetResolution(int index);
        [DispId(11)]
        void ZoomOut();
        [DispId(12)]
        void ZoomIn();
        [DispId(13)]
        void SetPaintPro(int pflag, int shapeType, int rgb, int penSize, int alpha);
        [DispId(14)]
        void RotateL();
        [DispId(15)]
        void RotateR();
        [DispId(16)]
        void ClearPaint();
        [DispId(17)]
        void TrueSize();
        [DispId(18)]
        int GetCurretResolutionIndex();
        [DispId(19)]
        int CaptureImage(string imgPath);
        [DispId(20)]
        string GetResolution(int index);
        [DispId(21)]
        int StartPreviewExp(int camIndex, int width, int height);
        [DispId(22)]
        int SavePaintImage(string imgPath);
        [DispId(23)]
        int SetBrightness(int val);
        /// <summary>
        /// Ranges come back as strings, so any numeric bounds must be parsed from the control's
        /// text.
        /// </summary>
        [DispId(24)]
        string GetBrightnessRange();
        [DispId(25)]
        int GetCurrentBrightness();
        [DispId(26)]
        int GetDefaultBrightness();
        [DispId(27)]
        int SetExposure(int val);
        [DispId(28)]
        string GetExposureRange();
        [DispId(29)]
        int GetCurrentExposure();
        [DispId(30)]
        int GetDefaultExposure();
        [DispId(31)]
        int SetContrast(int val);
        [DispId(32)]
        string GetContrastRange();
        [DispId(33)]
        int GetCurrentContrast();
        [DispId(34)]
        int GetDefaultContrast();
        [DispId(35)]
        int SetSaturation(int val);
        [DispId(36)]
        string GetSaturationRange();
    }

    /// <summary>
    /// With no members, no event call can be mapped onto this interface.
    /// </summary>
    [ComImport]
    [Guid("5d0c8a61-3f2e-4b8a-9c11-7e2f5a4b6d02")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DShowPieceEvents
    {
    }
}
