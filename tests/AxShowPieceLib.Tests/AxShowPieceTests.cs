/*
 * Checks the state the example falls into when control creation fails, which is a wrapper whose
 * ActiveX control was never created.
 */
namespace AxShowPieceLib.Tests
{
    using System.Windows.Forms;
    using Xunit;

    public class AxShowPieceTests
    {
        // Before the ActiveX control exists every method raises the state error naming it.
        [Fact]
        public void MethodsBeforeTheControlIsCreatedRaiseTheStateError()
        {
            // Not added to any form, so the ActiveX control is never created.
            var showPiece = new AxShowPiece();
            var error = Assert.Throws<AxHost.InvalidActiveXStateException>(() => showPiece.StartPreview(0));
            Assert.Contains("StartPreview", error.ToString());
            error = Assert.Throws<AxHost.InvalidActiveXStateException>(() => showPiece.CaptureImage("x.jpg"));
            Assert.Contains("CaptureImage", error.ToString());
        }
    }
}
