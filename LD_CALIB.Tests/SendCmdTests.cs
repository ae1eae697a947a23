/*
 * Drives MDL_COMM.sendCmd_PJ over loopback TCP against a FakePeer. Each test opens the link, sends
 * one 7-byte command and closes the link, then checks the bytes sent, the result and the error
 * code left in Module1.
 */
using System.Linq;
using Xunit;

namespace LD_CALIB.Tests
{
    /// <summary>sendCmd_PJ: the CKS checksum, the xx ack matching, a wrong ack and no answer.</summary>
    public class SendCmdTests
    {
        private static bool Send(FakePeer peer, string cmd, string ack)
        {
            // pLVMode is a module global that runStep also sets from /LV, and clearing it keeps an
            // earlier test's value out.
            Module1.pLVMode = false;
            MDL_COMM.pIPAddress = "127.0.0.1";
            MDL_COMM.pLan_Port = peer.Port;
            Assert.True(MDL_COMM.ComOpen_PJ());
            try
            {
                return MDL_COMM.sendCmd_PJ(cmd, ack);
            }
            finally
            {
                MDL_COMM.ComClose_PJ();
            }
        }

        [Fact]
        public void Checksum_And_xxMatching()
        {
            using (var peer = new FakePeer(7, new byte[] { 0x23, 0xCD, 0x55, 0x66, 2, 1, 0, 0x99 }))
            {
                // CKS becomes the low byte of the sum of the bytes before it: 0x03 + 0xCD + 0x01 +
                // 0xFF = 0x1D0, which is sent as 0xD0. The xx places of the ack accept any byte,
                // here 0x55, 0x66 and 0x99.
                Assert.True(Send(peer, "03 CD 00 00 01 FF CKS", "23 CD xx xx 02 01 00 xx"));
                Assert.Equal(new byte[] { 3, 0xCD, 0, 0, 1, 0xFF, 0xD0 }, peer.Received);
            }
        }

        [Fact]
        public void WrongAck_Is108()
        {
            // The sixth byte is 0x00 where the ack wants 0x01, so the answer is refused.
            using (var peer = new FakePeer(7, new byte[] { 0x23, 0xCD, 0, 0, 2, 0, 0, 0 }))
            {
                Assert.False(Send(peer, "03 CD 00 00 01 01 CKS", "23 CD xx xx 02 01 00 xx"));
                Assert.Equal("108", Module1.pErrorCode);
            }
        }

        [Fact]
        public void NoAnswer_Is102()
        {
            using (var peer = new FakePeer(7, null))
            {
                Assert.False(Send(peer, "03 CD 00 00 01 01 CKS", "23 CD xx xx 02 01 00 xx"));
                Assert.Equal("102", Module1.pErrorCode);
            }
        }
    }
}
