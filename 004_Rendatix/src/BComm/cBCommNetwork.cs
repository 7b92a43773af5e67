/*
 * Carries cBCommProtocol packets over TCP. Open connects and sets the send and receive timeouts.
 * Transfer then sends a command's header, body and footer streams, and feeds received bytes to the
 * protocol until it stops reporting Receiving. Close releases the stream and the socket and
 * ignores errors, so it can be called even if Open or Transfer never ran. Open must succeed before
 * Transfer, because Transfer reads TcpClientSock.
 */
using System;
using System.Net.Sockets;

using Rendatix.BCommLib;

using System.Windows.Forms;		//Application.DoEvents()を使用する際に必要

namespace Rendatix.BComm
{
    public class cBCommNetwork:cBCommDeviceBase
    {

        private String HostAddress;
        private Int32 PortNum;
        private Int32 Timeout;

        private TcpClient TcpClientSock ;
        private NetworkStream ns;

        public cBCommNetwork(String HostAddress, Int32 PortNum, Boolean CrLf, Int32 Timeout, Boolean EnableCheckSum)
            :base(Device.Network , CrLf , EnableCheckSum)
        {
            this.HostAddress = HostAddress;
            this.PortNum = PortNum;
            this.Timeout = Timeout;
        }

        public override Result Open()
        {
            Result bret;

            try
            {
                TcpClientSock = new TcpClient(HostAddress, PortNum);
                // Timeout is in milliseconds, as TcpClient expects. A read or write that takes
                // longer throws an IOException, and Transfer reports that as Result.Timeout.
                TcpClientSock.ReceiveTimeout = Timeout;
                TcpClientSock.SendTimeout = Timeout;
                bret = Result.OK;
            }
            catch
            {
                // Any failure to resolve the host or connect to it is reported as ConnectError,
                // and TcpClientSock keeps its previous value.
                bret = Result.ConnectError;
            }
            return bret;
        }
        public override Result Close()
        {
            try
            {
                ns.Close();
            }
            catch
            {
            }
            try
            {
                TcpClientSock.Close();
            }
            catch
            {
            }
            return Result.OK;
        }

        public override Boolean IsConnected()
        {
            Boolean connected = false;

            try
            {
                // Connected reflects the last socket operation, not a live check of the peer. A
                // null socket before Open throws here, so the result stays false.
                connected=TcpClientSock.Connected;
            }
            catch
            {
            }
            return connected;
        }

        public override Result Transfer(cBCommProtocolCommand cmd)
        {
            Result Ret=Result.OK;

            Byte[] Buff = new Byte[4096];
            Int32 ReadLength;

            try
            {
                // The stream is stored in ns so that Close can close it later.
                ns = TcpClientSock.GetStream();
                CommProtocol.Initialize(cmd);
                CommProtocol.CommandCreatePacket();

                // HeaderSend
                ReadLength = CommProtocol.CommandPacket.HeaderStream.Read(Buff, 0, Buff.Length);
                // The header and the footer are each sent from one Read into Buff, so each is
                // expected to fit in 4096 bytes.
                ns.Write(Buff, 0, ReadLength);

                // CommandBody
                Int64 AllSize;
                Int64 SumSize;

                AllSize = CommProtocol.CommandPacket.BodyStream.Length;
                SumSize = 0;
                // The body is copied in chunks of up to 4096 bytes until Length bytes are sent.
                // For example, 10000 bytes go out as 4096, 4096 and 1808.
                while (SumSize < AllSize)
                {
                    ReadLength = CommProtocol.CommandPacket.BodyStream.Read(Buff, 0, Buff.Length);
                    ns.Write(Buff, 0, ReadLength);
                    SumSize += (Int64)ReadLength;
                }

                // Footer
                ReadLength = CommProtocol.CommandPacket.FooterStream.Read(Buff, 0, Buff.Length);
                ns.Write(Buff, 0, ReadLength);

                cBCommProtocol.eResponseStatus resStat = cBCommProtocol.eResponseStatus.Receiving;

                // Response
                while(true)
                {
                    // Read blocks until data arrives or ReceiveTimeout expires. A return of 0
                    // means the peer closed the connection, which is reported as ConnectError.
                    ReadLength = ns.Read(Buff, 0, Buff.Length);
                    if (ReadLength > 0)
                    {
                        // The protocol parses each chunk and updates resStat. Any result other
                        // than OK ends the transfer at once and is returned as is.
                        Ret=CommProtocol.ResponseReceivePacket(Buff, ReadLength , ref resStat);
                        if (Ret != Result.OK) return Ret;

                        // DoEvents lets the Windows Forms message loop run between chunks, so a UI
                        // caller stays responsive during a long response.
                        Application.DoEvents();
                        if (resStat != cBCommProtocol.eResponseStatus.Receiving) break;
                    }
                    else
                    {
                        return Result.ConnectError;
                    }

                }

            }
            catch (InvalidOperationException)
            {
                // GetStream throws InvalidOperationException when the client is not connected, and
                // ObjectDisposedException, which derives from it, after Close. Both are reported
                // as ConnectError.
                return Result.ConnectError;
            }
            catch (Exception)
            {
                // Every other exception, including the IOException from a timed-out read or write,
                // is reported as Timeout.
                return Result.Timeout;
            }
            return Result.OK;
        }
    }
}
