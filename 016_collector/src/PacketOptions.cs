/// <summary>
/// Immutable holder for a weight, priority, mode, level and scale, set once in the constructor and
/// read back through one getter method per value, with no checks on the values.
/// </summary>
public sealed class PacketOptions
{
	private int weight;

	private byte priority;

	private byte mode;

	private byte level;

	private decimal scale;

	public PacketOptions(int weight, byte priority, byte mode, byte level, decimal scale)
	{
		this.weight = weight;
		this.priority = priority;
		this.mode = mode;
		this.level = level;
		this.scale = scale;
	}

	public int Weight()
	{
		return this.weight;
	}

	public byte Priority()
	{
		return this.priority;
	}

	public byte Mode()
	{
		return this.mode;
	}

	public byte Level()
	{
		return this.level;
	}

	public decimal Scale()
	{
		return this.scale;
	}
}
