/*
 * Keeps a DataGridView's rows in step with a list of FeatureInfo items through index-based insert,
 * update, remove and clear calls, one grid row per feature at the same index. Each row stores its
 * FeatureInfo in Tag. Inserts fill every column, while updates merge the incoming feature with the
 * stored one and refresh only the count columns.
 */
using System;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class ListFacadeBorrow : IListFacade<FeatureInfo>
    {
        private System.Windows.Forms.DataGridView grid;

        public ListFacadeBorrow(System.Windows.Forms.DataGridView control)
        {
            grid = control;
        }

        /// <summary>
        /// Features that are not served or are node-locked show the not-applicable abbreviation in
        /// both count columns; otherwise Total shows AvailableCount and In Use shows TotalUseCount.
        /// </summary>
        private void UpdateCounts(DataGridViewRow row, FeatureInfo feature)
        {
            if (feature.IsNotServed)
            {
                row.Cells["colTotal"].Value = Strings.NotApplicableAbbr;
                row.Cells["colInUse"].Value = Strings.NotApplicableAbbr;
                return;
            }

            if (feature.IsNodeLocked)
            {
                row.Cells["colTotal"].Value = Strings.NotApplicableAbbr;
                row.Cells["colInUse"].Value = Strings.NotApplicableAbbr;
                return;
            }

            row.Cells["colTotal"].Value = feature.AvailableCount.ToString();
            row.Cells["colInUse"].Value = feature.TotalUseCount.ToString();
        }

        public void InsertAtIndex(int index, FeatureInfo feature)
        {
            // A blank row is inserted first so its index matches the caller's list position before
            // the cells are filled.
            grid.Rows.Insert(index, 1);
            DataGridViewRow row = grid.Rows[index];
            row.Cells["colProduct"].Value = feature.ProductName;
            row.Cells["colActivation"].Value = feature.FeatureName;
            row.Cells["colVersion"].Value = feature.Version;
            UpdateCounts(row, feature);
            // A missing expiry date shows as not applicable instead of an empty cell.
            if (feature.ExpiryDate != null)
                row.Cells["colExpires"].Value = feature.ExpiryDate.Value.ToShortDateString();
            else
                row.Cells["colExpires"].Value = Strings.NotApplicableAbbr;
            // UpdateAtIndex reads this Tag back; a row without it is traced and left unchanged on
            // update.
            row.Tag = feature;
        }

        public void UpdateAtIndex(int index, FeatureInfo feature)
        {
            DataGridViewRow row = grid.Rows[index];
            FeatureInfo existingFeature = row.Tag as FeatureInfo;
            if (existingFeature == null)
            {
                Tracer.TraceCritical("ListFacadeBorrow.UpdateAtIndex: expected DataGridViewRow to have Tag property to be type FeatureInfo");
                return;
            }
            // The merged result replaces Tag, so later updates merge against it; the product,
            // activation, version and expiry cells keep their inserted values.
            FeatureInfo finfo = existingFeature.CoalesceForBorrow(feature);
            UpdateCounts(row, finfo);
            row.Tag = finfo;
        }

        public void RemoveAtIndex(int index)
        {
            grid.Rows.RemoveAt(index);
        }

        public void Clear()
        {
            grid.Rows.Clear();
        }
    }
}
