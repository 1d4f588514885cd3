using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Shared by source and target context events; TextLogControl raises it with EventArgs.Empty.
	/// </summary>
	public delegate	void	DTOContextChangedEventHandler(object sender, EventArgs e);

	/// <summary>
	/// Indicates if item is represented as string or xml.
	/// </summary>
	public enum DataItemType
	{
		String,
		XML,
		Reference
	}

	#region IDataSource (gets dragged and copied around...).

	/// <summary>
	/// Data Source control is a control that can export data to Data Target interface.
	/// </summary>
	public interface IDataSourceControl
    {
		/// <summary>
		/// The ViewControl class in Clipboard Window may use this method to obtain a clipboard compatible IDataObject from the control.
		/// </summary>
		/// <param name="requestedOperation">Copy, Cut or Move</param>
		DataObject CreateDataObject(DragDropEffects requestedOperation);

		/// <summary>
		/// The ViewControl class uses this method to determine whether the controls content can be copied to Clipboard
		/// </summary>
		DragDropEffects GetSourceEffects();

		/// <summary>
		/// Raise when the result of GetSourceEffects may have changed, such as after a selection
		/// change.
		/// </summary>
		event DTOContextChangedEventHandler SourceContextChanged;
    }

	/// <summary>
	/// Data Source Item is a item that can be added to a DataCollection and serialized (e.g Macro)
	/// </summary>
	public interface IDataSourceItem
	{
		DataItem CreateDataItem();
		DragDropEffects GetSourceEffects();
	}

	/// <summary>
	/// Data Source PropertyGridObject - supports Copy from PropertyGridControl to any other control which implements IDataSourceControl.CreateDataObject method
	/// </summary>
	public interface IDataSourcePropertyGridObject
	{
		/// <summary>
		/// Same contract as IDataSourceControl, applied to one property of the grid object.
		/// </summary>
		DataObject CreateDataObject(DragDropEffects requestedOperation ,PropertyDescriptor propDescriptor);
		DragDropEffects GetSourceEffects(PropertyDescriptor propDescriptor);
	}
	#endregion

	#region IDataTarget (gets things dragged onto it, supports cut and paste onto it)


	/// <summary>
	/// Interface IDataTargetItem must be implemented by classes that can import data and are intended to be attached to a DataTransferControl.
	/// </summary>
	public interface IDataTargetItem 
	{
		/// <summary>
		/// IDataTargetControl implementation must use this method to obtain data in different formats
		/// declared supported by that control from a data transfer object.
		/// </summary>
		void TransferData(TransferDataDTArgs tda);
		/// <summary>
		/// Returning DragDropEffects.None refuses the data; TextLogControl always does so.
		/// </summary>
		DragDropEffects GetTargetEffects(IDataObject data);
	}

	/// <summary>
	/// Interface IDataTargetControl must be implemented by controls that can import data and are intended to be attached to a DataTransferControl.
	/// </summary>
	public interface IDataTargetControl: IDataTargetItem
    {
		/// <summary>
		/// Raise when GetTargetEffects may return a different result.
		/// </summary>
		event DTOContextChangedEventHandler TargetContextChanged;
    }

	/// <summary>
	/// Data Target PropertyGridObject - supports transferring data into a property of a property grid object.
	/// </summary>
	public interface IDataTargetPropertyGridObject
	{
		DragDropEffects GetTargetEffects(IDataObject data, PropertyDescriptor propDescriptor);
		string GetDataString(TransferDataDTArgs tda, PropertyDescriptor propDescriptor);
	}


		#endregion

}
