namespace Rendatix.BComm
{
	/// <summary>
	/// Separate enum in its own namespace with the same members as Rendatix.BCommLib.Device.
	/// </summary>
	public enum Device
	{
		Serial,
		Network
	}
}
