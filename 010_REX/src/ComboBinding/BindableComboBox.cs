/*
 * Extends the REX combo box so each displayed string is backed by a model object. Each setter
 * fills a private record list and the visible Items side by side, in the same order, taking each
 * object's display text from the model. Selecting by object goes through that same text:
 * SetSelectedRecord finds the item with the matching string, and GetSelectedRecord scans the
 * records for the one whose text equals the control's current Text.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Controls;
using System.Collections.ObjectModel;

namespace ComboBinding
{
    /// <summary>
    /// Контрол REX ComboBox нового типа.
    /// Позволяет хранить данные в любом виде.
    /// </summary>
    internal class BindableComboBox : REXComboBox
    {        
        /// <summary>
        /// Holds the model objects behind the visible items. Each setter clears it together with
        /// Items, so it only holds the objects from the last setter call, in display order.
        /// </summary>
        private List<Object> records;
        
        public BindableComboBox()
        {
            records = new List<object>();
        }

        #region Utilites

        /// <summary>
        /// Bar sets are listed by their GetValue text; an empty collection leaves the box empty.
        /// </summary>
        public void SetUnitRecords(ReadOnlyCollection<RebarModel.BarSet> items)
        {
            records.Clear();
            this.Items.Clear();
            foreach (RebarModel.BarSet imBarNorm in items)
            {
                records.Add(imBarNorm);
                this.Items.Add(imBarNorm.GetValue());
            }
        }

        public void SetGroupedUnitRecords(ReadOnlyCollection<GroupedUnitModel.RebarBend> items)
        {
            records.Clear();
            this.Items.Clear();
            foreach (GroupedUnitModel.RebarBend imBarShape in items)
            {
                records.Add(imBarShape);
                // Rebar bends are listed by their material name, so two bends with the same
                // material show as identical lines and only the first can be found again by text.
                this.Items.Add(imBarShape.GetMaterial().GetName());
            }
        }

        public void SetPlainUnitRecords(ReadOnlyCollection<PlainUnitModel.RebarHook> items)
        {
            records.Clear();
            this.Items.Clear();
            foreach (PlainUnitModel.RebarHook imBar in items)
            {
                records.Add(imBar);
                this.Items.Add(imBar.GetValue());
            }
        }
        #endregion

        #region Переопределение функций доступа к данным 
        /// <summary>
        /// Выбранный, существующий интерфейс к данным объекта.
        /// </summary>
        public object GetSelectedRecord()
        {
            // Returns null when the current Text matches no record, for example when nothing was
            // loaded or the text differs from every item.
            return FindSelectedRecord();
        }

        /// <summary>
        /// Позволяет выбрать, существующий интерфейс к данным объекта.
        /// </summary>
        public void SetSelectedRecord(object record)
        {
            SelectRecord(record);
        }
        #endregion

        //Выделяет в контроле строку, соответствующую объекту
        private void SelectRecord(object record)
        {
            // The record types are tried in turn. A null or an object of any other type selects
            // nothing and leaves the current selection as it was.
            RebarModel.BarSet imBarNorm = record as RebarModel.BarSet;
            if (null != imBarNorm)
            {
                SelectItemByText(imBarNorm.GetValue());
            }
            else
            {
                GroupedUnitModel.RebarBend imBarShape = record as GroupedUnitModel.RebarBend;
                if (null != imBarShape)
                {
                    SelectItemByText(imBarShape.GetMaterial().GetName());
                }
                else
                {
                    PlainUnitModel.RebarHook imBar = record as PlainUnitModel.RebarHook;
                    if (null != imBar)
                    {
                        SelectItemByText(imBar.GetValue());
                    }
                }
            }
        }

        #region Object Selection
        //Находит объект, соответствующий тексту контрола
        private object FindSelectedRecord()
        {
            // The lookup goes by text, not by index: the first record whose display text equals
            // Text wins, so duplicate texts resolve to the earliest record.
            string tmpStr = this.Text;
            RebarModel.BarSet imBarNorm;
            GroupedUnitModel.RebarBend imBarShape;
            PlainUnitModel.RebarHook imBar;

            foreach (object obj in records)
            {
                imBarNorm = obj as RebarModel.BarSet;
                if (null != imBarNorm)
                {
                    if (imBarNorm.GetValue() == tmpStr)
                    {
                        return obj;
                    }
                    // continue keeps a record of this type from falling through to the casts for
                    // the other types.
                    continue;
                }

                imBarShape = obj as GroupedUnitModel.RebarBend;
                if (null != imBarShape)
                {
                    if (imBarShape.GetMaterial().GetName() == tmpStr)
                    {
                        return obj;
                    }
                    continue;
                }

                imBar = obj as PlainUnitModel.RebarHook;
                if (null != imBar)
                {
                    if (imBar.GetValue() == tmpStr)
                    {
                        return obj;
                    }
                }
            }
            return null;
        }

        //Выделяет в контроле объект
        private void SelectItemByText(string text)
        {

            // Linear search over the displayed strings; if no item matches, SelectedIndex is left
            // unchanged.
            for (int i = 0; i < this.Items.Count; i++)
            {
                if (text == this.Items[i].ToString())
                {
                    this.SelectedIndex = i;
                    break;
                }
            }
        }
        #endregion

    }

}
