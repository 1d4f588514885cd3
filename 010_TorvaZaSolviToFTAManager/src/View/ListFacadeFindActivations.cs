/*
 * Maps FeatureInfo items onto rows of a CustomDataGrid for IListFacade, addressing cells by column
 * names that must exist in the grid. The row's Tag keeps the FeatureInfo. Inserting fills every
 * column and may deemphasize the row, adding error text for expired or not-yet-started features.
 * Updating only merges the new data into the tagged feature and refreshes the count columns.
 */
using System;

using TorvaZa.SolviTo.FTACore;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
	public class ListFacadeFindActivations : IListFacade<FeatureInfo>
	{
		private CustomDataGrid grid;

		public ListFacadeFindActivations(CustomDataGrid grid)
		{
			this.grid = grid;
		}

		/// <summary>
		/// A feature that is not served shows N/A in all three count columns. A node-locked feature
		/// shows N/A for total and in-use, and its borrowed column still depends on MaxBorrowHours
		/// being above zero.
		/// </summary>
		private void UpdateCounts(DataGridViewRow row, FeatureInfo feature)
		{
			if (feature.IsNotServed)
			{
				row.Cells["colActTotal"].Value = Strings.NotApplicableAbbr;
				row.Cells["colActInUse"].Value = Strings.NotApplicableAbbr;
				row.Cells["colActBorrowed"].Value = Strings.NotApplicableAbbr;

				return;
			}

			// node-locked activations have no total or in-use counts
			if (feature.IsNodeLocked)
			{
				row.Cells["colActTotal"].Value = Strings.NotApplicableAbbr;
				row.Cells["colActInUse"].Value = Strings.NotApplicableAbbr;
			}
			else
			{
				// populate the data
				row.Cells["colActTotal"].Value = feature.AvailableCount.ToString();
				row.Cells["colActInUse"].Value = feature.TotalUseCount.ToString();
			}
			if (feature.MaxBorrowHours > 0)
			{
                row.Cells["colActBorrowed"].Value = feature.BorrowedUseCount.ToString();
            }
			else
			{
                row.Cells["colActBorrowed"].Value = Strings.NotApplicableAbbr;
            }
		}

		public void InsertAtIndex(int index, FeatureInfo feature)
		{
			// insert new blank row
			this.grid.Rows.Insert(index, 1);

			// color it and stuff it if it's expired
			if (feature.IsExpired)
			{
				// set deemphasized color
				CustomDataGrid.SetRowState(grid.Rows[index], CustomDataGrid.RowState.Deemphasized);

				// write that the activation has expired
				if (feature.ExpiryDate != null)
				{
					DateTime expirydate = (DateTime)feature.ExpiryDate;
					grid.Rows[index].ErrorText = string.Format(Strings.ExpiredWarning, expirydate.ToLongDateString());
				}
			}
			else
			{	
				// further, if the start date is known and its not started yet
				if (feature.StartDate != null){
					DateTime today = DateTime.Now;
					// Today's date is taken at midnight. A start of 09:00 today is later than
					// midnight, so the row is deemphasized, while a start at exactly midnight
					// today counts as started.
					DateTime todaysdate = new DateTime(today.Year, today.Month, today.Day);
					DateTime abstarttime = (DateTime)feature.StartDate;
					if (abstarttime > todaysdate){

						CustomDataGrid.SetRowState(grid.Rows[index], CustomDataGrid.RowState.Deemphasized);

						grid.Rows[index].ErrorText = string.Format(Strings.NotYetStartedWarning, abstarttime.ToLongDateString()) ;
					}

				}
			}
			
			// populate the feature information
			grid.Rows[index].Cells["colActProduct"].Value = feature.ProductName;
			grid.Rows[index].Cells["colActActivation"].Value = feature.FeatureName;
			grid.Rows[index].Cells["colActVersion"].Value = feature.Version;
			grid.Rows[index].Cells["colActSerialNumber"].Value = feature.SerialNumber;
			grid.Rows[index].Cells["colActLocation"].Value = feature.Server;

			// update the counts
			UpdateCounts(grid.Rows[index], feature);

			// set the expiration
			if (feature.ExpiryDate != null)
			{
				DateTime expiresOn = (DateTime)feature.ExpiryDate;
				grid.Rows[index].Cells["colActExpires"].Value = expiresOn.ToShortDateString();
			}
			else
			{
				// special case for borrowed activations
				if (feature.IsBorrowed && feature.BorrowEndTime != null)
				{
					DateTime borrowend = (DateTime)feature.BorrowEndTime;
					grid.Rows[index].Cells["colActExpires"].Value = borrowend.ToLocalTime().ToShortDateString();
				}
				else
				{
					grid.Rows[index].Cells["colActExpires"].Value = Strings.NotApplicableAbbr;
				}
			}

			// set the tag
			grid.Rows[index].Tag = feature;
		}

		/// <summary>
		/// Needs the Tag set by InsertAtIndex; a row without one is traced and left unchanged. Only
		/// the count columns are refreshed. Names, dates, colour and error text keep their values
		/// from insertion, while the Tag is replaced by the Coalesce result.
		/// </summary>
		public void UpdateAtIndex(int index, FeatureInfo feature)
		{
			DataGridViewRow row = this.grid.Rows[index];
			FeatureInfo featTag = row.Tag as FeatureInfo;
			if (featTag == null)
			{
				Tracer.TraceCritical("ListFacadeFindActivations.UpdateAtIndex: expected DataGridViewRow to have Tag property to be type FeatureInfo");
				return;
			}

			FeatureInfo copy = featTag.Coalesce(feature);
			UpdateCounts(row, copy);

			this.grid.Rows[index].Tag = copy;
		}

		public void RemoveAtIndex(int index)
		{
			this.grid.Rows.RemoveAt(index);
		}

		public void Clear()
		{
			this.grid.Rows.Clear();
		}
	}
}
