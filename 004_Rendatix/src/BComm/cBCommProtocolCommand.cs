/*
 * Holds the settings for one exchange passed to Transfer: a command from eBCommCommand, flags for
 * whether the command and the response carry bodies and whether the data is binary, a file name, a
 * response code and a data stream.
 */
using System;

using System.IO;
using Rendatix.BComm;

namespace Rendatix.BComm
{
    public class cBCommProtocolCommand
    {
        public enum eBCommCommand
        {
            SAV,
            LOD,
            SAVBIN,
            LODBIN,
            DEL,
            DRQALL,
            DRQALAL,
            DRQPRAL,
            FLDPWD,
            FLDDRQ,
            FLDCHG,
            FLDMAKE,
            FLDDEL,
            IOCREF,
            REDDATE,
            REDPLCD,
            WRTPLCD
        }
        public eBCommCommand Command;
        public Boolean CmmandBodyExist;
        public Boolean ResponseBodyExist;

        public Boolean Binary;

        public String FileName;
        public Int32 ResponseCode;
        public Stream TargetStream;
    }
}
