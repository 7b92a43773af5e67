/*
 * Abstract base for a communication device: it stores the device kind and builds one
 * cBCommProtocol from the line-ending and checksum flags, which derived classes use when they run
 * Transfer.
 */
using System;
using Rendatix.BCommLib;

using Rendatix.BComm;

namespace Rendatix.BComm
{
    public abstract class cBCommDeviceBase
    {
        protected Device Device;
        protected cBCommProtocol CommProtocol;

        public abstract Result Open();
        public abstract Result Close();
        public abstract Boolean IsConnected();
        public abstract Result Transfer(cBCommProtocolCommand cmd);

        protected cBCommDeviceBase(Device Device , Boolean CrLf , Boolean EnableCheckSum)
        {
            this.Device = Device;

            CommProtocol=new cBCommProtocol(CrLf , EnableCheckSum);
        }
    }
}
