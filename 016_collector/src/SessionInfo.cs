/*
 * Immutable record of a session's count, offset, limit, start and end times, label, retry count
 * and amount, all fixed by the constructor and exposed through getter methods. The constructor
 * does no validation, so an end before the start, a negative limit or a null label are stored as
 * given.
 */
using System;

public sealed class SessionInfo
{
	private int count;

	private int offset;

	private int limit;

	private DateTime startTime;

	private DateTime endTime;

	private string label;

	private int retries;

	private decimal amount;

	public SessionInfo(int count, int offset, int limit, DateTime startTime, DateTime endTime, string label, int retries, decimal amount)
	{
		this.count = count;
		this.offset = offset;
		this.limit = limit;
		this.startTime = startTime;
		this.endTime = endTime;
		this.label = label;
		this.retries = retries;
		this.amount = amount;
	}

	public int Count()
	{
		return this.count;
	}

	public int Offset()
	{
		return this.offset;
	}

	public int Limit()
	{
		return this.limit;
	}

	public DateTime StartTime()
	{
		return this.startTime;
	}

	public DateTime EndTime()
	{
		return this.endTime;
	}

	public string Label()
	{
		return this.label;
	}

	public int Retries()
	{
		return this.retries;
	}

	public decimal Amount()
	{
		return this.amount;
	}
}
