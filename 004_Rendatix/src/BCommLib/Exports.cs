/*
 * Declares the contract of a device communication library exposed to COM: configure, open, close
 * and test calls, with status reported through Result and transport chosen by Device.
 */
using System.Runtime.InteropServices;

namespace Rendatix.BCommLib
{
	public enum Device
	{
		Serial,
		Network
	}

	public enum Result
	{
		OK,
		NoWorkingFolder,
		DeleteWorkingFileError,
		FileAccessError,
		OpenError,
		ParameterError,
		NotOpend,
		ConnectError,
		ResponseAbnormal,
		ChekSumError,
		Timeout,
		ProtocolError,
		QuitRequest,
		NumberError,
		AxisError,
		DataError,
		SpecificFieldError,
		OtherError
	}

	[ComVisible(true)]
	public interface IBCommLib
	{
		Result Config(Device dev, string port_ip, int port_rate, string WorkingFolder);
		Result Open();
		void Close();
		int Test();
	}
}
