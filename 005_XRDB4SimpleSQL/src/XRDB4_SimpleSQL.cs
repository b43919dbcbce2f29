/*
 * Turns item and nano records from the XRDB4 extraction into one MySQL script. Parse_Begin opens
 * the SQL_Writter, and Parse_End closes it as either committed or aborted. For each record,
 * ItemNano_Begin stores its id and nano flag. ItemNano then writes the item and attribute rows and
 * resets the per-record counters. The action and event callbacks that follow use those counters to
 * number their actionEvent, requirements, functions and functionArgs rows.
 */
using System.Threading;
using System.Collections.Generic;
using XRDB4_Extras;
using XRDB4_SimpleSQL.Tables;

namespace XRDB4_SimpleSQL
{
    public class XRDB4_SimpleSQL : XRDB4_Extras.Plugin
    {
        /// <summary>
        /// Shared state set by ItemNano_Begin and read by the per-record callbacks.
        /// </summary>
        int recordID;
        private SQL_Writter sqlWritter;
        private bool isNano;
        /// <summary>
        /// Per-record counters reset in ItemNano; funcID keeps counting across all events of a
        /// record instead of restarting for each event.
        /// </summary>
        private int actionID;
        private int eventID;
        private int funcID;

        public XRDB4_Extras.ExtractRecordDictionary.ExtractRecord[] ExtractInfo()
        {
            XRDB4_Extras.ExtractRecordDictionary extDict = new XRDB4_Extras.ExtractRecordDictionary();

            List<XRDB4_Extras.ExtractRecordDictionary.ExtractRecord> erecs = new List<XRDB4_Extras.ExtractRecordDictionary.ExtractRecord>();
            erecs.Add(extDict.Items);
            erecs.Add(extDict.NanoPrograms);

            return erecs.ToArray();
        }

        public event XRDB4_Extras.Plugin.AbortEventHandler Abort;
        public event XRDB4_Extras.Plugin.ChangePriorityEventHandler ChangePriority;

        public void Parse_Begin(string OutputPath, string AOVersion, bool SkippedCompare, string CommandLine)
        {
            // The AO version string becomes part of the file name, and true drops the database
            // before recreating it.
            string fileName = OutputPath + "\\" + "XRDB4-SimpleSQL_v" + AOVersion + ".sql";
            sqlWritter = new SQL_Writter(fileName, true);
            // The Abort event is raised when comparison checks were not skipped; by then the
            // writer has already created the file.
            if (!SkippedCompare) Abort("This plugin requires a full parse.\r\nPlease skip comparison checks.");
            ChangePriority(ThreadPriority.AboveNormal);
        }

        public bool ItemNano_Begin(int AOID, bool IsNano, XRDB4_Extras.Plugin.ChangeStates ChangeState)
        {
            recordID = AOID;
            isNano = IsNano;
            return true;
        }

        public void ItemNano(XRDB4_Extras.Plugin.ItemNanoInfo Info, XRDB4_Extras.Plugin.ItemNanoKeyVal[] Attributes)
        {
            // Writes an empty line to separate each record's statements in the script.
            sqlWritter.SW.WriteLine("");
            sqlWritter.Items.Insert(recordID, isNano, Info.Name, Info.Description);
            foreach (XRDB4_Extras.Plugin.ItemNanoKeyVal inkv in Attributes)
            {
                sqlWritter.Attributes.Insert(recordID, Table_Attributes.attrTypes.NORMAL, inkv.AttrKey, inkv.AttrVal);
            }
            // The counters are reset here, so the action and event callbacks depend on ItemNano
            // coming first for each record; otherwise they would keep counting from the previous
            // record.
            actionID = 0;
            eventID = 0;
            funcID = 0;
        }

        /// <summary>
        /// actionID counts from 1 within a record. The requirements get reqID values 1, 2, … and
        /// funcID 0 because they belong to an action.
        /// </summary>
        public void ItemNanoAction(int ActionNum, XRDB4_Extras.Plugin.ItemNanoRequirement[] Requirements)
        {
            actionID++;
            sqlWritter.ActionEvent.Insert(recordID, Table_ActionEvent.aeTypes.ACTION, actionID, ActionNum);
            int a = 0;
            foreach (XRDB4_Extras.Plugin.ItemNanoRequirement inr in Requirements)
            {
                ++a;
                sqlWritter.Requirements.Insert(recordID, Table_Requirements.reqTypes.ACTION, actionID, 0, a, inr.Target, inr.AttrNum, inr.MainOp, inr.AttrValue, inr.ChildOp);
            }
        }

        public void ItemNanoAttackAndDefense(XRDB4_Extras.Plugin.ItemNanoKeyVal[] Attack, XRDB4_Extras.Plugin.ItemNanoKeyVal[] Defense)
        {
            foreach (XRDB4_Extras.Plugin.ItemNanoKeyVal inkv in Attack)
            {
                sqlWritter.Attributes.Insert(recordID, Table_Attributes.attrTypes.ATTACK_PERCENT, inkv.AttrKey, inkv.AttrVal);
            }
            foreach (XRDB4_Extras.Plugin.ItemNanoKeyVal inkv in Defense)
            {
                sqlWritter.Attributes.Insert(recordID, Table_Attributes.attrTypes.DEFENSE_PERCENT, inkv.AttrKey, inkv.AttrVal);
            }
        }

        /// <summary>
        /// For a record whose first event has two functions and whose second has one, funcID takes
        /// the values 1, 2 and then 3. Requirement and argument positions restart at 1 for each
        /// function.
        /// </summary>
        public void ItemNanoEventAndFunctions(int EventNum, XRDB4_Extras.Plugin.ItemNanoFunction[] Functions)
        {
            eventID++;
            sqlWritter.ActionEvent.Insert(recordID, Table_ActionEvent.aeTypes.EVENT, eventID, EventNum);
            foreach (XRDB4_Extras.Plugin.ItemNanoFunction inf in Functions)
            {
                ++funcID;
                sqlWritter.Functions.Insert(recordID, eventID, funcID, inf.FunctionNum, inf.Target, inf.TickCount, inf.TickInterval);
                int a = 0;
                foreach (XRDB4_Extras.Plugin.ItemNanoRequirement inr in inf.FunctionReqs)
                {
                    ++a;
                    sqlWritter.Requirements.Insert(recordID, Table_Requirements.reqTypes.FUNCTION, eventID, funcID, a, inr.Target, inr.AttrNum, inr.MainOp, inr.AttrValue, inr.ChildOp);
                }
                int b = 0;
                foreach (string ins in inf.FunctionArgs)
                {
                    ++b;
                    sqlWritter.FunctionArgs.Insert(recordID, funcID, b, ins);
                }
            }
        }

        /// <summary>
        /// Animation and sound sets are received but write nothing.
        /// </summary>
        public void ItemNanoAnimSets(int ActionNum, int[] AnimData)
        {
        }

        public void ItemNanoSoundSets(int ActionNum, int[] AnimData)
        {
        }

        public void ItemNano_End()
        {
        }
        
        /// <summary>
        /// Passes the abort flag through, so an aborted parse deletes the file and a finished one
        /// gets its COMMIT.
        /// </summary>
        public void Parse_End(bool Aborted)
        {
            sqlWritter.Close(Aborted);
        }

        /// <summary>
        /// Returns false for every non-item record type; the OtherData callbacks below write
        /// nothing.
        /// </summary>
        public bool OtherData_Begin(int AOID, int RecordType, XRDB4_Extras.Plugin.ChangeStates ChangeState)
        {
            return false;
        }

        public void OtherData(byte[] BinaryData)
        {
        }

        public void OtherData_End()
        {
        }
    }
}
