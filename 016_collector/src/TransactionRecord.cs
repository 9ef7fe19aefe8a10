/*
 * Holds eight values set once in the constructor and read back only through getters, whose names
 * follow a different scheme from the parameters.
 */
using System;

public sealed class TransactionRecord
{
    private Int32 m_source;
    private Int32 m_destination;
    private Int32 m_status;
    private DateTime m_flowDateTime;
    private Int32 m_exceptions;
    private decimal m_cpuUsage;
    private string m_nameIP;
    private bool m_isFlowStartTime;

    public TransactionRecord(int source, int destination, int status, DateTime flowDateTime, int exceptions, decimal cpuUsage, string nameIP, bool isFlowStartTime)
    {
        m_source = source;
        m_destination = destination;
        m_status = status;
        m_flowDateTime = flowDateTime;
        m_exceptions = exceptions;
        m_cpuUsage = cpuUsage;
        m_nameIP = nameIP;
        m_isFlowStartTime = isFlowStartTime;
    }

    /// <summary>
    /// Returns the constructor's source argument.
    /// </summary>
    public Int32 GetOrderId()
    {
        return m_source;
    }

    /// <summary>
    /// Returns the constructor's destination argument.
    /// </summary>
    public Int32 GetQuantity()
    {
        return m_destination;
    }

    public Int32 GetStatus()
    {
        return m_status;
    }

    public DateTime GetCreatedAt()
    {
        return m_flowDateTime;
    }

    public Int32 GetPriority()
    {
        // Returns the constructor's exceptions argument.
        return m_exceptions;
    }

    /// <summary>
    /// Returns the constructor's cpuUsage argument.
    /// </summary>
    public decimal GetTotal()
    {
        return m_cpuUsage;
    }

    public string GetCustomerName()
    {
        // Returns the constructor's nameIP argument.
        return m_nameIP;
    }

    public bool GetIsActive()
    {
        // Returns the constructor's isFlowStartTime flag.
        return m_isFlowStartTime;
    }
}
