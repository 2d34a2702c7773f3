/*
 * Hosts a COM ActiveX control inside Windows Forms through AxHost and exposes its dispatch
 * interface as ordinary .NET methods for camera preview, resolution choice, image settings, zoom,
 * rotation, drawing and image capture. AxHost drives the life cycle: once the native control
 * exists it calls AttachInterfaces, which stores the COM interface in the ocx field, and then
 * CreateSink, which connects an event sink. DetachSink disconnects that sink when the control is
 * torn down. Each wrapper method first checks ocx and throws InvalidActiveXStateException while no
 * interface is attached. Otherwise it forwards its arguments unchanged and returns the native
 * result as is.
 */
namespace AxShowPieceLib
{
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using ShowPieceLib;
    
    
    /// <summary>
    /// DesignTimeVisible lets the Windows Forms designer show this control. The Clsid attribute
    /// names the COM class and must match the GUID string passed to the base constructor below.
    /// </summary>
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    [System.Windows.Forms.AxHost.ClsidAttribute("{6bbf38c2-c2fa-4bb9-9561-56807e2c983f}")]
    public class AxShowPiece : System.Windows.Forms.AxHost
    {
        // ocx
        private ShowPieceLib._DShowPiece ocx = null;
        
        // event related
        private AxShowPieceEventMulticaster eventMulticaster;
        /// <summary>
        /// Handle for the connection made in CreateSink. DetachSink calls Disconnect on it, so it
        /// is only meaningful after a successful CreateSink.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// AxHost uses this CLSID string to create the native control, so it must stay in step with
        /// the ClsidAttribute on the class.
        /// </summary>
        public AxShowPiece()
            : base("6bbf38c2-c2fa-4bb9-9561-56807e2c983f")
        {
            // Registers AboutBox with AxHost so the host can show the control's about box. Like
            // every wrapper, AboutBox throws if the interface is not attached yet.
            SetAboutBoxDelegate(new System.Windows.Forms.AxHost.AboutBoxDelegate(AboutBox));
        }
        
        /// <summary>
        /// This guard-then-forward shape repeats in each wrapper below. No range or argument checks
        /// are made on the .NET side.
        /// </summary>
        public virtual int GetCurrentSaturation()
        {
            // The exception names the member and marks it as a method invocation, so a caller can
            // tell which call ran before the native control was ready.
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetCurrentSaturation", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetCurrentSaturation();
            return ret;
        }
        
        public virtual int GetDefaultSaturation()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetDefaultSaturation", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetDefaultSaturation();
            return ret;
        }
        
        /// <summary>
        /// The flag goes to the native control as a plain int. Which values switch auto exposure on
        /// or off is decided there, not in this wrapper.
        /// </summary>
        public virtual int SetAutoExposure(int flag)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetAutoExposure", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SetAutoExposure(flag);
            return ret;
        }
        
        /// <summary>
        /// isFrozen is an int rather than a bool, so any value, not just 0 or 1, reaches the native
        /// control unchanged.
        /// </summary>
        public virtual int FrozenVideo(int isFrozen)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("FrozenVideo", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.FrozenVideo(isFrozen);
            return ret;
        }
        
        public virtual void AboutBox()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("AboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.AboutBox();
        }
        
        /// <summary>
        /// camIndex is passed straight through. StartPreviewExp below is the variant that also
        /// sends a width and height.
        /// </summary>
        public virtual int StartPreview(int camIndex)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("StartPreview", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.StartPreview(camIndex);
            return ret;
        }
        
        public virtual void BestSize()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("BestSize", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.BestSize();
        }
        
        /// <summary>
        /// The count comes from the native control for the given camera. SetResolution and
        /// GetResolution take an index but do no bounds check here, so an out-of-range index is
        /// left to the native side.
        /// </summary>
        public virtual int GetResolutionCount(int camIndex)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetResolutionCount", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetResolutionCount(camIndex);
            return ret;
        }
        
        public virtual int StopPreview()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("StopPreview", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.StopPreview();
            return ret;
        }
        
        public virtual int SetResolution(int index)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetResolution", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SetResolution(index);
            return ret;
        }
        
        public virtual void ZoomOut()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("ZoomOut", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.ZoomOut();
        }
        
        public virtual void ZoomIn()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("ZoomIn", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.ZoomIn();
        }
        
        /// <summary>
        /// All five drawing settings are forwarded as ints without clamping or conversion. For
        /// example, a penSize of 0 or a negative alpha reaches the native control exactly as given.
        /// </summary>
        public virtual void SetPaintPro(int pflag, int shapeType, int rgb, int penSize, int alpha)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetPaintPro", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.SetPaintPro(pflag, shapeType, rgb, penSize, alpha);
        }
        
        public virtual void RotateL()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("RotateL", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.RotateL();
        }
        
        public virtual void RotateR()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("RotateR", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.RotateR();
        }
        
        public virtual void ClearPaint()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("ClearPaint", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.ClearPaint();
        }
        
        public virtual void TrueSize()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("TrueSize", AxHost.ActiveXInvokeKind.MethodInvoke);

            this.ocx.TrueSize();
        }
        
        public virtual int GetCurretResolutionIndex()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetCurretResolutionIndex", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetCurretResolutionIndex();
            return ret;
        }
        
        /// <summary>
        /// The path is marshalled to COM as given. Null, empty or invalid paths are not checked
        /// here, and the native int result is returned untouched.
        /// </summary>
        public virtual int CaptureImage(string imgPath)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("CaptureImage", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.CaptureImage(imgPath);
            return ret;
        }
        
        public virtual string GetResolution(int index)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetResolution", AxHost.ActiveXInvokeKind.MethodInvoke);

            string ret = this.ocx.GetResolution(index);
            return ret;
        }
        
        /// <summary>
        /// Like StartPreview, but width and height also go through unchecked, so a 0 x 0 request is
        /// the native control's to handle.
        /// </summary>
        public virtual int StartPreviewExp(int camIndex, int width, int height)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("StartPreviewExp", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.StartPreviewExp(camIndex, width, height);
            return ret;
        }
        
        /// <summary>
        /// Follows the same path handling as CaptureImage: no validation here, and the native
        /// result is passed back.
        /// </summary>
        public virtual int SavePaintImage(string imgPath)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SavePaintImage", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SavePaintImage(imgPath);
            return ret;
        }
        
        public virtual int SetBrightness(int val)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetBrightness", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SetBrightness(val);
            return ret;
        }
        
        /// <summary>
        /// The range arrives as a string rather than two numbers. Callers must parse it themselves
        /// before calling SetBrightness with a value inside it. The same holds for the exposure,
        /// contrast and saturation range getters below.
        /// </summary>
        public virtual string GetBrightnessRange()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetBrightnessRange", AxHost.ActiveXInvokeKind.MethodInvoke);

            string ret = this.ocx.GetBrightnessRange();
            return ret;
        }
        
        public virtual int GetCurrentBrightness()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetCurrentBrightness", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetCurrentBrightness();
            return ret;
        }
        
        public virtual int GetDefaultBrightness()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetDefaultBrightness", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetDefaultBrightness();
            return ret;
        }
        
        public virtual int SetExposure(int val)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetExposure", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SetExposure(val);
            return ret;
        }
        
        public virtual string GetExposureRange()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetExposureRange", AxHost.ActiveXInvokeKind.MethodInvoke);

            string ret = this.ocx.GetExposureRange();
            return ret;
        }
        
        public virtual int GetCurrentExposure()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetCurrentExposure", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetCurrentExposure();
            return ret;
        }
        
        public virtual int GetDefaultExposure()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetDefaultExposure", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetDefaultExposure();
            return ret;
        }
        
        public virtual int SetContrast(int val)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetContrast", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SetContrast(val);
            return ret;
        }
        
        public virtual string GetContrastRange()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetContrastRange", AxHost.ActiveXInvokeKind.MethodInvoke);

            string ret = this.ocx.GetContrastRange();
            return ret;
        }
        
        public virtual int GetCurrentContrast()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetCurrentContrast", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetCurrentContrast();
            return ret;
        }
        
        public virtual int GetDefaultContrast()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetDefaultContrast", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.GetDefaultContrast();
            return ret;
        }
        
        public virtual int SetSaturation(int val)
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetSaturation", AxHost.ActiveXInvokeKind.MethodInvoke);

            int ret = this.ocx.SetSaturation(val);
            return ret;
        }
        
        public virtual string GetSaturationRange()
        {
            if (this.ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetSaturationRange", AxHost.ActiveXInvokeKind.MethodInvoke);

            string ret = this.ocx.GetSaturationRange();
            return ret;
        }
        
        /// <summary>
        /// AxHost calls this after AttachInterfaces. If anything here throws, the exception is
        /// swallowed, the control keeps working without events, and cookie is left unset.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {            
                // Create the event multicaster, and connect to the connection point
                this.eventMulticaster = new AxShowPieceEventMulticaster(this);      
                // ConnectionPointCookie looks up the connection point for _DShowPieceEvents on ocx
                // and advises the multicaster on it. The multicaster must implement that
                // interface, as its declaration below does.
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(ShowPieceLib._DShowPieceEvents));
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// AxHost calls this when tearing the control down, so the native control stops calling
        /// into the multicaster. If CreateSink never set cookie, the Disconnect call throws inside
        /// this try and is ignored.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // disconnect from connection point
                this.cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// GetOcx returns the native control's COM object. If the cast to _DShowPiece fails, the
        /// exception is swallowed and ocx stays null. Every wrapper then throws
        /// InvalidActiveXStateException instead of calling into COM.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                this.ocx = (ShowPieceLib._DShowPiece)GetOcx();
            }
            catch (System.Exception)
            {
            }
        }
    }
    
    
    /// <summary>
    ///This class supports the AxControl infrastructure and is not intended to be used directly from your code.
    ///</summary>
    [ClassInterface(ClassInterfaceType.None)]         
    public class AxShowPieceEventMulticaster: ShowPieceLib._DShowPieceEvents
    {
        /// <summary>
        /// The hosting wrapper that created this sink in CreateSink.
        /// </summary>
        private AxShowPiece parent;
        
        /// <summary>
        /// CreateSink constructs a new multicaster each time it runs, always passing the wrapper
        /// itself as parent.
        /// </summary>
        public AxShowPieceEventMulticaster(AxShowPiece parent)
        {
            this.parent  = parent;
        }
    }
}
