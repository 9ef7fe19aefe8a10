using System;
using System.Collections.Generic;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Data.SqlClient;
using System.ServiceProcess;

/// <summary>
/// This class holds a NetFlow v9 template and its fields
/// </summary>
public sealed class FlowTemplate
{
    /// <summary>
    /// Template header  is declared as private to restrict the same getting set or get directly from outside the class NetFlowV9Template class
    /// </summary>
    private NFStructures.V9TemplateHeader header;

    /// <summary>
    /// List of template fields is declared as private to restrict the same getting set or get directly from outside the class NetFlowV9Template class.
    /// </summary>
    private List<NFStructures.V9TemplateField> fields;

    /// <summary>
    /// Length of single data flow is the private data memeber created to hold single data flow length for a given template
    /// </summary>
    private ushort FlowTotalLength;

    /// <summary>
    /// Padding value for a given template is stored in private data memeber PaddingLength
    /// </summary>
    private ushort PaddingLength;

    /// <summary>
    /// NetFlowV9Template class constructor which sets template id of a given template
    /// </summary>
    /// <param name="id">templateId which is to be set</param>
    public FlowTemplate(ushort id)
    {
        // Field count and total length start at zero and only grow as fields are added.
        header.templateId = id;
        fields = new List<NFStructures.V9TemplateField>();
    }

    /// <summary>
    /// This function adds template attributes to a given template
    /// Side Effect             :   templateFields list is filled with template field object
    ///                             NF v9 template header object is filled with fields length and  total length of the total single/multiple flow data set for a given template 
    /// </summary>
    /// <param name="type">type is of ushort type</param>
    /// <param name="length">length is of ushort type</param>
    /// <returns>no value is returned</returns>
    public void AddField(ushort type, ushort length)
    {
        NFStructures.V9TemplateField field = new NFStructures.V9TemplateField();
        field.Type = type;
        field.Length = length;
        this.fields.Add(field);
        // The total length is the sum of the field lengths. It wraps silently if the sum passes
        // 65535.
        this.FlowTotalLength += length;
        header.fieldCount++;
    }

    /// <summary>
    /// Behaves like AddField but takes an already built field, which is stored as given.
    /// </summary>
    public void AddFieldEntry(NFStructures.V9TemplateField field)
    {
        this.fields.Add(field);
        this.FlowTotalLength += field.Length;
        header.fieldCount++;
    }

    /// <summary>
    /// This function returns the List<V9TemplateField> of the NetFlow v9 template
    /// </summary>
    /// <param name="fields">no parameters are necessary</param>
    /// <returns><strong>List< V9TemplateField></strong> of the NetFlow v9 template is returned</returns>
    public List<NFStructures.V9TemplateField> GetFields() { return this.fields; }

    /// <summary>
    /// This function returns the templateId of the NetFlow v9 template
    /// </summary>
    /// <param name="templateId">no parameters are necessary</param>
    /// <returns><strong>templateId</strong> of the NetFlow v9 template is returned</returns>
    public ushort GetTemplateId() { return this.header.templateId; }

    /// <summary>
    /// This function returns the fieldCount of the NetFlow v9 template
    /// </summary>
    /// <param name="fieldCount">no parameters are necessary</param>
    /// <returns><strong>fieldCount</strong> of the NetFlow v9 template is returned</returns>
    public ushort GetFieldCount() { return this.header.fieldCount; }

    /// <summary>
    /// This function returns the RecordLength of the NetFlow v9 template
    /// </summary>
    /// <param name="fieldCount">no parameters are necessary</param>
    /// <returns><strong>RecordLength</strong> of the NetFlow v9 template is returned</returns>
    public ushort GetHeaderLength()
    {
        // Four bytes per field plus eight for the header. For example, 10 fields give (10 + 2) * 4
        // = 48.
        return (ushort)((GetFieldCount() + 2) * 4);
    }

    /// <summary>
    /// This function returns the flowTotalLength of the NetFlow v9 template
    /// </summary>
    /// <param name="flowTotalLength">no parameters are necessary</param>
    /// <returns><strong>flowTotalLength</strong> of the NetFlow v9 template is returned</returns>
    public ushort GetDataLength() { return this.FlowTotalLength; }

    /// <summary>
    /// This function sets PaddingValue for a given template
    /// Side Effect             :   padding value of the template is stored
    /// </summary>
    /// <param name="PaddingLength">PaddingLength is of type ushort</param>
    /// <returns>no value is returned</returns>
    public void SetReserved(ushort value) { this.PaddingLength = value; }

    /// <summary>
    /// This function gets the PaddingValue of the current template
    /// </summary>
    /// <param name="PaddingValue">no parameters are necessary while getting value from net flow template object</param>
    /// <returns><strong>PaddingValue</strong> of the current net flow v9 template is returned</returns>
    public ushort GetReserved() { return this.PaddingLength; }
}
