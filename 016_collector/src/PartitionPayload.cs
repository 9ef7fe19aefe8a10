/// <summary>
/// Pairs a named byte payload with its host endpoint and partition; only name and payload are
/// public.
/// </summary>
internal sealed class PartitionPayload
{
	private HostEndpoint _Endpoint;
	private uint _Partition;
	public string name;
	public byte[] payload;

	public PartitionPayload(string name, byte[] payload, HostEndpoint endpoint, uint partition)
	{
		this._Endpoint = endpoint;
		this._Partition = partition;
		this.name = name;
		this.payload = payload;
	}
}
