/*
 * Sends protocol commands over a serial port and reads the reply. Open builds a SerialPort from
 * stored settings: the caller's port, baud rate and timeout, plus fixed 7 data bits, no parity,
 * one stop bit, and DTR and RTS on. Transfer needs a successful Open first. It asks CommProtocol
 * to build the packet, writes the header, the body in 4096-byte chunks and the footer, then feeds
 * each received chunk to the protocol until the response is no longer Receiving.
 */
using System;
using System.IO.Ports;
using Rendatix.BCommLib;


namespace Rendatix.BComm
{
    /// <summary>
    /// シリアル通信クラス
    /// </summary>
    public class cBCommSerial : cBCommDeviceBase
    {
        /// <summary>
        /// Created by Open and used by Transfer and Close.
        /// </summary>
        private SerialPort Port;

        //--------------------------------
        // Config
        //--------------------------------
        private cSerialParam Param = new cSerialParam();

        /// <summary>
        /// Defaults for the serial line; the constructor overrides only the port name, baud rate
        /// and timeout.
        /// </summary>
        private class cSerialParam
        {
            public string ComPort;
            public int Baudrate;
            public int Timeout;
            public Parity ParityBit;
            public int DataBit;
            public StopBits StopBit;
            public bool DtrEnable;
            public bool RtsEnable;

            public cSerialParam()
            {
                ComPort = string.Empty;
                Baudrate = 9600;
                ParityBit = System.IO.Ports.Parity.None;
                DataBit = 7;
                StopBit = System.IO.Ports.StopBits.One;
                DtrEnable = true;
                RtsEnable = true;
                Timeout = 0;
            }
        }

        public cBCommSerial(string ComPort, int Baudrate, bool CrLf, int Timeout, bool EnableCheckSum)
            : base(Device.Serial, CrLf, EnableCheckSum)
        {
            this.Param.ComPort = ComPort;
            this.Param.Baudrate = Baudrate;
            this.Param.Timeout = Timeout;
        }

        /// <summary>
        /// シリアル通信　接続
        /// </summary>
        /// <returns></returns>
        public override Result Open()
        {
            Result Ret;
            try
            {
                this.Port = new SerialPort(this.Param.ComPort, this.Param.Baudrate, this.Param.ParityBit, this.Param.DataBit, this.Param.StopBit);
                this.Port.DtrEnable = this.Param.DtrEnable;
                this.Port.RtsEnable = this.Param.RtsEnable;
                // A timeout of 0 means no timeout. Any other value is used in milliseconds for
                // both reads and writes, e.g. 500 waits half a second.
                if (this.Param.Timeout == 0)
                {
                    //なしの指定
                    this.Port.ReadTimeout = System.IO.Ports.SerialPort.InfiniteTimeout;   // !!!!!!!!!  DANGER
                    this.Port.WriteTimeout = System.IO.Ports.SerialPort.InfiniteTimeout;   // !!!!!!!!!  DANGER
                }
                else
                {
                    //あり(引数指定)
                    this.Port.ReadTimeout = this.Param.Timeout;
                    this.Port.WriteTimeout = this.Param.Timeout;
                }
                this.Port.Open();
                Ret = Result.OK;
            }
            catch
            {
                Ret = Result.ConnectError;
            }
            return Ret;
        }

        /// <summary>
        /// シリアル通信　切断
        /// </summary>
        /// <returns></returns>
        public override Result Close()
        {
            // Port is created only in Open, and not when Open failed on the port name.
            if (this.Port != null)
            {
                this.Port.Close();
                this.Port.Dispose();
            }

            return Result.OK;
        }

        /// <summary>
        /// 接続中かどうか
        /// </summary>
        /// <returns></returns>
        public override bool IsConnected()
        {
            return true;
        }

        /// <summary>
        /// コマンド送受信
        /// </summary>
        /// <param name="cmd"></param>
        /// <returns></returns>
        public override Result Transfer(cBCommProtocolCommand cmd)
        {
            Result Ret = Result.OK;
            byte[] buf = new byte[4096];
            int Len;

            try
            {
                // Initialize must precede CommandCreatePacket, since it binds cmd and resets the
                // packet streams.
                CommProtocol.Initialize(cmd);
                CommProtocol.CommandCreatePacket();
                // The header and the footer are each sent with a single read of up to 4096 bytes.
                Len = CommProtocol.CommandPacket.HeaderStream.Read(buf, 0, buf.Length);
                this.Port.Write(buf, 0, Len);
                long LenBodyStream = CommProtocol.CommandPacket.BodyStream.Length;
                // The body can be longer than the buffer, so it is sent in chunks until its full
                // Length has been written.
                for (long i = 0; i < LenBodyStream; )
                {
                    Len = CommProtocol.CommandPacket.BodyStream.Read(buf, 0, buf.Length);
                    this.Port.Write(buf, 0, Len);
                    i += Len;
                }
                Len = CommProtocol.CommandPacket.FooterStream.Read(buf, 0, buf.Length);
                this.Port.Write(buf, 0, Len);

                cBCommProtocol.eResponseStatus status = cBCommProtocol.eResponseStatus.Receiving;
                do
                {
                    // SerialPort.Read returns once at least one byte is available, or throws
                    // TimeoutException when ReadTimeout is finite.
                    Len = this.Port.Read(buf, 0, buf.Length);
                    Ret = CommProtocol.ResponseReceivePacket(buf, Len, ref status);
                    // A parse or check error ends the exchange at once with that result.
                    if (Ret != Result.OK) return Ret;
                    // !!!!!!!!!!!!!!!!!!   NO protect for BLOCK -  BROKEN Serial will halt Everything... Easily!
                } while (status == cBCommProtocol.eResponseStatus.Receiving);
            }
            catch (System.TimeoutException)
            {
                // Raised by a serial read or write whose timeout expired.
                Ret = Result.Timeout;
            }
            catch (Exception)
            {
                Ret = Result.OtherError;
            }
            return Ret;
        }
    }
}
