/*
 * Builds outgoing command packets and reassembles and checks the matching response for a protocol
 * framed by a mark character and LF bytes. Initialize must run before each exchange, because it
 * binds the command and gives CommandPacket and ResponsePacket fresh streams. CommandCreatePacket
 * then writes the header, an optional length line, the body link and a checksum footer, and
 * rewinds the three streams so the sender can read them in order. Received chunks go to
 * ResponseReceivePacket, whose byte-level state machine in ResponseBuildPacket stores the bytes
 * and records the offsets of the mark and each LF. Once the end mark arrives, the header echo, the
 * checksum and the body are checked in that order against those offsets.
 */
using System;
using System.Text;
using System.IO;
using Rendatix.BCommLib;

namespace Rendatix.BComm
{
    /// <summary>
    /// プロトコル処理クラス
    /// </summary>
    public class cBCommProtocol
    {
        /// <summary>
        /// 区切り文字
        /// </summary>
        public string Delimiter;

        /// <summary>
        /// ラインフィード
        /// </summary>
        public string Lf;

        /// <summary>
        /// マーク
        /// </summary>
        public string Mark;

        /// <summary>
        /// コマンド識別子
        /// </summary>
        public string CommandID;

        /// <summary>
        /// レスポンス識別子
        /// </summary>
        public string ResponseID;

        /// <summary>
        /// チェックサム有効/無効フラグ
        /// </summary>
        public bool EnableCheckSum = true;

        /// <summary>
        /// Command bound by Initialize; every packet build and response check reads it, so
        /// Initialize must be called first.
        /// </summary>
        private cBCommProtocolCommand Cmd;

        /// <summary>
        /// All framing text is converted as ASCII, one byte per character, which the fixed header
        /// offsets rely on.
        /// </summary>
        private Encoding AscEnc = Encoding.GetEncoding("us-ascii");

        /// <summary>
        /// Outgoing parts: Initialize creates the header and footer streams, and
        /// CommandCreatePacket chooses the body.
        /// </summary>
        public cCommandPacket CommandPacket;

        /// <summary>
        /// Receive state for the current response, reset by Initialize.
        /// </summary>
        public cResponsePacket ResponsePacket;

        
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="CrLf"></param>
        /// <param name="EnableCheckSum"></param>
        public cBCommProtocol(bool CrLf, bool EnableCheckSum)
        {
            Lf = "\n"; //Ducument set 0A as LF. Not depended on OS Platform

            Mark = "%";
            CommandID = "C";
            ResponseID = "R";

            // Only the outgoing delimiter changes here; response parsing matches only the LF byte,
            // and ResponseGetBody handles a CR before it.
            if (CrLf == true)
            {
                //Rendatix original, different from general telnet
                Delimiter = "\r\n";
            }
            else
            {
                //General telnet function don't need CR.
                Delimiter = "\n";
            }
            this.EnableCheckSum = EnableCheckSum;

            // The packets hold no streams until Initialize is called.
            this.CommandPacket = new cCommandPacket();
            this.ResponsePacket = new cResponsePacket();
        }

        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="Cmd"></param>
        public void Initialize(cBCommProtocolCommand Cmd)
        {
            this.Cmd = Cmd;
            this.CommandPacket.Initialize();
            this.ResponsePacket.Initialize();
        }

        /// <summary>
        /// コマンドパケット作成
        /// </summary>
        public void CommandCreatePacket()
        {
            // The header is written first because the footer checksum covers it.
            this.CreateHeader();
            if (this.Cmd.CmmandBodyExist == true)
            {
                if (this.Cmd.Binary == true)
                {
                    // A binary body gets an extra line holding its length in ASCII decimal: a
                    // 1024-byte stream adds the digits 1024 between two delimiters.
                    this.AddDelimiter(CommandPacket.HeaderStream);
                    byte[] sz = AscEnc.GetBytes(this.Cmd.TargetStream.Length.ToString());
                    this.CommandPacket.HeaderStream.Write(sz, 0, sz.Length);
                }
                this.AddDelimiter(CommandPacket.HeaderStream);
                // The caller's stream becomes the body by reference. It must be seekable, because
                // the checksum reads its Length and rewinds it.
                this.CommandPacket.BodyStream = this.Cmd.TargetStream;
            }
            else
            {
                this.CommandPacket.BodyStream = new MemoryStream();
            }
            // The footer must come after the body is set, since its checksum sums the header, the
            // body and the delimiter.
            this.CreateFooter();

            // Writing and summing leave the streams at their ends; rewinding lets the sender read
            // each one from the start.
            this.CommandPacket.HeaderStream.Seek(0, SeekOrigin.Begin);
            this.CommandPacket.BodyStream.Seek(0, SeekOrigin.Begin);
            this.CommandPacket.FooterStream.Seek(0, SeekOrigin.Begin);
        }

        /// <summary>
        /// ヘッダ作成
        /// </summary>
        public void CreateHeader()
        {
            string s = string.Empty;
            // Command 12 gives "%C12", padded to 9 characters. The file name is cut to 8
            // characters and the whole header is padded to 19, so a command longer than 7
            // characters is not cut and pushes the name to the right.
            s = this.Mark + this.CommandID + this.Cmd.Command.ToString();
            s = s.PadRight(9);
            if (this.Cmd.FileName != string.Empty)
            {
                string t = string.Empty;
                if (this.Cmd.FileName.Length > 8)
                {
                    t = this.Cmd.FileName.Substring(0, 8);
                }
                else
                {
                    t = this.Cmd.FileName;
                }
                s += t;
            }
            s = s.PadRight(19);
            byte[] b = this.AscEnc.GetBytes(s);
            this.CommandPacket.HeaderStream.Write(b, 0, b.Length);
        }

        /// <summary>
        /// デリミタ追加
        /// </summary>
        /// <param name="stream"></param>
        /// <returns>LFのbyteを除く合計</returns>
        public ushort AddDelimiter(Stream stream)
        {
            // Writes the delimiter and sums only its bytes before the LF, as the response checksum
            // also stops before the LF: "\r\n" gives 13 and "\n" gives 0.
            ushort sum = 0;
            byte[] b = AscEnc.GetBytes(this.Delimiter);
            stream.Write(b, 0, b.Length);
            foreach (byte c in b)
            {
                if (c == 0x0a) break;
                sum += c;
            }
            return sum;
        }

        /// <summary>
        /// フッタ作成
        /// </summary>
        public void CreateFooter()
        {
            // Offset 1 leaves the leading mark out of the sum. A ushort wraps at 65536, which is a
            // multiple of 16, so wrapping does not change the remainder taken below.
            ushort sum = CalcCheckSum(this.CommandPacket.HeaderStream, 1);
            sum += this.CalcCheckSum(this.CommandPacket.BodyStream, 0);
            sum += this.AddDelimiter(this.CommandPacket.FooterStream);
            // Only the sum mod 16 is sent, as two decimal digits and the mark: a sum of 181 gives
            // 5 and the text "05%".
            sum %= 16;
            string s = sum.ToString().PadLeft(2, '0') + "%";
            byte[] b = this.AscEnc.GetBytes(s);
            this.CommandPacket.FooterStream.Write(b, 0, b.Length);
        }

        /// <summary>
        /// レスポンスパケットを受けて１つのレスポンスにまとめる
        /// </summary>
        /// <param name="buf"></param>
        /// <param name="len"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public Result ResponseReceivePacket(byte[] buf, int len, ref eResponseStatus status)
        {
            // Each call feeds one received chunk. Complete is set only when all three checks pass;
            // on an error, status keeps its previous value.
            Result Rslt;
            Rslt = this.ResponseBuildPacket(buf, len);
            if (Rslt != Result.OK) return Rslt;

            switch (this.ResponsePacket.Step)
            {
                case cResponsePacket.eStep.Finish:
                    // The checks use offsets recorded while parsing, so they run only after the
                    // end mark. The header check also fills Cmd.ResponseCode.
                    Rslt = this.ResponseCheckHeader(ref this.Cmd.ResponseCode);
                    if (Rslt != Result.OK) goto Finish;

                    Rslt = this.ResponseCheckSum();
                    if (Rslt != Result.OK) goto Finish;

                    Rslt = this.ResponseGetBody();
                    if (Rslt != Result.OK) goto Finish;

                    status = eResponseStatus.Complete;
                    break;
                default:
                    status = eResponseStatus.Receiving;
                    break;
            }
        Finish:
            return Rslt;
        }

        /// <summary>
        /// レスポンスパケットを受けて１つのレスポンスにまとめる
        /// </summary>
        /// <param name="buf"></param>
        /// <param name="len"></param>
        /// <returns></returns>
        public Result ResponseBuildPacket(byte[] buf, int len)
        {
            // Only the first byte of the mark and of LF is compared, so each is matched as a
            // single byte.
            byte[] Mk = AscEnc.GetBytes(Mark);
            byte[] Lfb = AscEnc.GetBytes(Lf);
            int i;
            // Counts the bytes that follow the end mark in this chunk. Finish is never left, so
            // these bytes are the tail of the chunk, and they are not stored.
            int reduction = 0;

            for (i = 0; i < len; i++)
            {
                // Pos is an offset counted across all calls. It equals this byte's offset in
                // ResponseStream, because every earlier byte was stored.
                switch (ResponsePacket.Step)
                {
                    case cResponsePacket.eStep.WaitStartMark:
                        // Bytes before the mark are passed over by the parser but still stored,
                        // which is why later checks seek from StartMarkPos.
                        if (buf[i] == Mk[0])
                        {
                            if (this.Cmd.ResponseBodyExist == true)
                            {
                                ResponsePacket.Step = cResponsePacket.eStep.WaitLF1;
                            }
                            else
                            {
                                ResponsePacket.Step = cResponsePacket.eStep.WaitEndMark;
                            }
                            ResponsePacket.StartMarkPos = ResponsePacket.Pos;
                        }
                        break;
                    case cResponsePacket.eStep.WaitLF1:
                        if (buf[i] == Lfb[0])
                        {
                            if (Cmd.Binary == true)
                            {
                                ResponsePacket.Step = cResponsePacket.eStep.WaitBinLength;
                            }
                            else
                            {
                                ResponsePacket.Step = cResponsePacket.eStep.WaitEndMark;
                            }
                            ResponsePacket.LF1Pos = ResponsePacket.Pos;
                        }
                        break;
                    // Length digits go into the space-filled 10-byte buffer, and long.Parse
                    // ignores the leftover trailing spaces: "512" followed by seven spaces parses
                    // as 512.
                    case cResponsePacket.eStep.WaitBinLength:
                        if (buf[i] == Lfb[0])
                        {
                            try
                            {
                                ResponsePacket.BinaryLength = long.Parse(AscEnc.GetString(ResponsePacket.bufBinLength));
                                // An empty payload has no byte to count, so it goes on to the closing LF.
                                ResponsePacket.Step = ResponsePacket.BinaryLength == 0 ? cResponsePacket.eStep.WaitLF2 : cResponsePacket.eStep.WaitBinEnd;
                                // The payload starts at the byte right after this LF.
                                ResponsePacket.BinStartPos = ResponsePacket.Pos + 1;
                            }
                            catch
                            {
                                ResponsePacket.Step = cResponsePacket.eStep.Finish;
                                goto ParseError;
                            }
                        }
                        else if (buf[i] == Mk[0])
                        {
                            // A mark instead of a length line ends the response with no length
                            // parsed, so BinaryLength stays 0.
                            ResponsePacket.Step = cResponsePacket.eStep.Finish;
                            ResponsePacket.EndMarkPos = ResponsePacket.Pos;
                        }
                        else
                        {
                            // More than 10 length characters is a protocol error.
                            if (ResponsePacket.bufBinLengthCount < ResponsePacket.bufBinLength.Length)
                            {
                                ResponsePacket.bufBinLength[ResponsePacket.bufBinLengthCount++] = buf[i];
                            }
                            else
                            {
                                ResponsePacket.Step = cResponsePacket.eStep.Finish;
                                goto ParseError;
                            }
                        }
                        break;
                    case cResponsePacket.eStep.WaitBinEnd:
                        // Every byte is counted as payload, including the mark and LF, until
                        // BinaryLength bytes have passed.
                        if (++ResponsePacket.BinaryReceivedLength == ResponsePacket.BinaryLength)
                        {
                            ResponsePacket.Step = cResponsePacket.eStep.WaitLF2;
                        }
                        break;
                    case cResponsePacket.eStep.WaitLF2:
                        if (buf[i] == Lfb[0])
                        {
                            ResponsePacket.Step = cResponsePacket.eStep.WaitEndMark;
                            ResponsePacket.LF2Pos = ResponsePacket.Pos;
                        }
                        break;
                    case cResponsePacket.eStep.WaitEndMark:
                        if (buf[i] == Lfb[0])
                        {
                            // Each LF before the end mark moves LF2Pos, so it ends at the last LF,
                            // which comes right before the two checksum digits.
                            this.ResponsePacket.LF2Pos = ResponsePacket.Pos;
                        }
                        else if (buf[i] == Mk[0])
                        {
                            ResponsePacket.Step = cResponsePacket.eStep.Finish;
                            this.ResponsePacket.EndMarkPos = ResponsePacket.Pos;
                        }
                        break;
                    case cResponsePacket.eStep.Finish:
                    default:
                        reduction += 1;
                        break;
                }
                ResponsePacket.Pos++;
            }

            try
            {
                // Only the bytes up to and including the end mark are stored.
                this.ResponsePacket.ResponseStream.Write(buf, 0, len - reduction);
            }
            catch
            {
                ResponsePacket.Step = cResponsePacket.eStep.Finish;
                goto OtherError;
            }
            return Result.OK;
        ParseError: return Result.ProtocolError;
        OtherError: return Result.OtherError;
        }

        /// <summary>
        /// レスポンス　ヘッダチェック
        /// </summary>
        /// <param name="rc"></param>
        /// <returns></returns>
        private Result ResponseCheckHeader(ref int rc)
        {
            // Compares "%R" with the first two bytes of the stored response, read from the start
            // mark on, as bytes before it are stored too.
            byte[] hdr = AscEnc.GetBytes(Mark + ResponseID);
            char[] tmp = new char[2];

            // １文字目と２文字目を確認
            this.ResponsePacket.ResponseStream.Seek(this.ResponsePacket.StartMarkPos, SeekOrigin.Begin);
            for (int i = 0; i < hdr.Length; i++)
            {
                if (hdr[i] != Convert.ToByte(this.ResponsePacket.ResponseStream.ReadByte()))
                {
                    goto ProtocolError;
                }
            }

            // The response echoes the command header: bytes 2 to 16 after the start mark must
            // equal those of the sent header. If the stored data ends early, ReadByte returns -1
            // and Convert.ToByte throws; nothing here catches that, so it reaches the caller.
            CommandPacket.HeaderStream.Seek(hdr.Length, SeekOrigin.Begin);

            // ３文字目～１７文字目を確認
            int length = 15;
            for (int i = 0; i < length; i++)
            {
                byte b0, b1;
                b0 = Convert.ToByte(CommandPacket.HeaderStream.ReadByte());
                b1 = Convert.ToByte(this.ResponsePacket.ResponseStream.ReadByte());
                if (b0 != b1)
                {
                    goto ProtocolError;
                }
            }

            // レスポンスコードを取り出し
            this.ResponsePacket.ResponseStream.Seek(this.ResponsePacket.StartMarkPos + 17, SeekOrigin.Begin);
            tmp[0] = Convert.ToChar(this.ResponsePacket.ResponseStream.ReadByte());
            tmp[1] = Convert.ToChar(this.ResponsePacket.ResponseStream.ReadByte());
            string s = new string(tmp);
            try
            {
                rc = int.Parse(s);
            }
            catch
            {
                rc = 0;
                goto ResponseAbnormal;
            }
            if (s != "00")
            {
                goto ResponseAbnormal;
            }
            return Result.OK;
        ProtocolError: return Result.ProtocolError;
        ResponseAbnormal: return Result.ResponseAbnormal;
        }

        /// <summary>
        /// レスポンス　チェックサム
        /// </summary>
        /// <returns></returns>
        public Result ResponseCheckSum()
        {
            Result Rslt = Result.OK;
            try
            {
                // The sum covers the bytes from just after the start mark up to, but not
                // including, LF2Pos. The CR of a CRLF is therefore counted, matching CreateFooter.
                this.ResponsePacket.ResponseStream.Seek(this.ResponsePacket.StartMarkPos + 1, SeekOrigin.Begin);

                long length = this.ResponsePacket.LF2Pos - this.ResponsePacket.StartMarkPos - 1;

                // If no LF was recorded after the mark, the length is not positive and the check
                // is skipped with OK.
                if (length > 0)
                {
                    // チェックサムを計算
                    ushort CalcSum = 0;
                    byte[] bt;
                    bt = new byte[1];
                    for (long i = 0; i < length; i++)
                    {
                        this.ResponsePacket.ResponseStream.Read(bt, 0, bt.Length);
                        CalcSum += bt[0];
                    }

                    // レスポンスに格納されているチェックサムを取り出し
                    this.ResponsePacket.ResponseStream.Read(bt, 0, 1);
                    bt = new byte[2];
                    this.ResponsePacket.ResponseStream.Read(bt, 0, bt.Length);
                    // The digits are parsed even when checking is off, so non-digits there still
                    // give ProtocolError through the catch.
                    int RecvSum = int.Parse(AscEnc.GetString(bt));

                    // ２つのチェックサムを比較する
                    if (this.EnableCheckSum != false)
                    {
                        // Bytes 'R', '1', '2' after the mark sum to 181, and 181 % 16 = 5, which
                        // must equal the received "05".
                        if ((CalcSum % 16) == RecvSum)
                        {
                            Rslt = Result.OK;
                        }
                        else
                        {
                            Rslt = Result.ChekSumError;
                        }
                    }
                    else
                    {
                        Rslt = Result.OK;
                    }
                }
            }
            catch
            {
                Rslt = Result.ProtocolError;
            }

            return Rslt;
        }

        /// <summary>
        /// レスポンス　ボディを取得する
        /// </summary>
        /// <returns></returns>
        public Result ResponseGetBody()
        {
            long start = 0;
            long length = 0;
            bool lf3 = false;
            byte[] cr = AscEnc.GetBytes("\r");
            try
            {
                // A CR just before LF2Pos means the body line ended with CRLF. If LF2Pos is still
                // 0, seeking to -1 throws and the method returns OtherError.
                this.ResponsePacket.ResponseStream.Seek(this.ResponsePacket.LF2Pos - 1, SeekOrigin.Begin);
                if (Convert.ToByte(this.ResponsePacket.ResponseStream.ReadByte()) == cr[0])
                {
                    lf3 = true;
                }
                if (this.Cmd.ResponseBodyExist == true)
                {
                    if (Cmd.Binary == true)
                    {
                        start = this.ResponsePacket.BinStartPos;
                        length = this.ResponsePacket.BinaryLength;
                    }
                    else
                    {
                        // A text body starts after the first LF. With LF1Pos 20, "AB" at 21 and
                        // 22, a CR at 23 and LF2Pos 24, the length is 24 - 20 - 2 = 2.
                        start = this.ResponsePacket.LF1Pos + 1;
                        if (lf3 == true)
                        {
                            // 下を引いて２つのLFを除外
                            length = this.ResponsePacket.LF2Pos - this.ResponsePacket.LF1Pos - 2;
                        }
                        else
                        {
                            // 下を引いて改行を除外 
                            length = this.ResponsePacket.LF2Pos - this.ResponsePacket.LF1Pos - 1;
                        }

                    }
                    if (this.Cmd.TargetStream != null)
                    {
                        // The body is written from the start of the target stream; bytes already
                        // there past the copied length are not removed.
                        this.ResponsePacket.ResponseStream.Seek(start, SeekOrigin.Begin);
                        this.Cmd.TargetStream.Seek(0, SeekOrigin.Begin);
                        for (int i = 0; i < length; i++)
                        {
                            this.Cmd.TargetStream.WriteByte(Convert.ToByte(this.ResponsePacket.ResponseStream.ReadByte()));
                        }
                    }
                    else
                    {
                        // A body is expected but there is no stream to receive it.
                        return Result.OtherError;
                    }
                }
            }
            catch
            {
                return Result.OtherError;
            }
            return Result.OK;
        }

        /// <summary>
        /// Sums the bytes from offset to the end and leaves the stream at its end. The stream must
        /// be seekable and report its Length.
        /// </summary>
        public ushort CalcCheckSum(Stream stream, int offset)
        {
            ushort sum = 0;

            stream.Seek(offset, SeekOrigin.Begin);
            for (int i = 0; i < stream.Length - offset; i++)
            {
                sum += Convert.ToByte(stream.ReadByte());
            }

            return sum;
        }

        /// <summary>
        /// Parts are sent in the order header, body, footer. Initialize does not create the body;
        /// CommandCreatePacket sets it.
        /// </summary>
        public class cCommandPacket
        {
            public MemoryStream HeaderStream;
            public Stream BodyStream;
            public MemoryStream FooterStream;

            public void Initialize()
            {
                this.HeaderStream = new MemoryStream();
                this.FooterStream = new MemoryStream();
            }
        }

        
        /// <summary>
        /// Parser state and stored bytes for one response. All positions are offsets into
        /// ResponseStream, which holds every byte up to the end mark.
        /// </summary>
        public class cResponsePacket
        {
            /// <summary>
            /// Steps in arrival order. Finish is terminal until Initialize resets Step to
            /// WaitStartMark.
            /// </summary>
            public enum eStep
            {
                WaitStartMark,
                WaitLF1,
                WaitBinLength,
                WaitBinEnd,
                WaitLF2,
                WaitEndMark,
                Finish,
            }

            public MemoryStream ResponseStream;
            public eStep Step;
            public long Pos;
            public long StartMarkPos;
            public long LF1Pos;
            public long BinStartPos;
            public long LF2Pos;
            public long EndMarkPos;
            public byte[] bufBinLength = new byte[10];
            public uint bufBinLengthCount;
            public long BinaryLength;
            public long BinaryReceivedLength;

            public void Initialize()
            {
                this.ResponseStream = new MemoryStream();
                this.Step = eStep.WaitStartMark;
                this.Pos = 0;
                this.StartMarkPos = 0;
                this.LF1Pos = 0;
                this.LF2Pos = 0;
                this.EndMarkPos = 0;
                for (int i = 0; i < this.bufBinLength.Length; i++)
                {
                    // Spaces rather than zeros, so unused slots parse as whitespace.
                    this.bufBinLength[i] = 0x20;
                }
                this.bufBinLengthCount = 0;
                this.BinaryLength = 0;
                this.BinaryReceivedLength = 0;
            }
        }

        /// <summary>
        /// Receiving means the response needs more chunks; Complete means it was parsed and all
        /// checks passed.
        /// </summary>
        public enum eResponseStatus
        {
            Receiving,
            Complete,
        }
    }
}
