/*
 * Turns a record's field values, fetched as XML from the GartaNia web service, into typed workflow
 * variables that derived activities can use. CacheMetadata copies the table, record and
 * workflow-version ids from the root sequence. LoadFields needs a NativeActivityMetadata, so it
 * runs while metadata is being cached. It uses those ids to fetch the fields and declares one
 * nullable variable per recognised field type, plus one string variable per internal property, and
 * records each variable in WorkflowVariables. UpdateFields fetches again at run time and writes
 * fresh values into those same variables, matched by name and type. SerializedFieldTypes supplies
 * the field-to-type map that both methods read.
 */
using System;
using System.Activities;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Linq.Expressions;
using GartaNia.Fundamentals.Model;
using GartaNia.Workflow.Common;

namespace GartaNia.Workflow.ActivitiesV2
{
    public abstract class ComplexActivityBase : GartaniaBaseActivity
    {
        /// <summary>
        /// Holds every variable LoadFields declares; UpdateFields finds entries here by lower-cased
        /// name, so a variable missing from this list is never refreshed. The list is created only
        /// when null and never cleared, so a second LoadFields appends duplicates and lookups then
        /// hit the first match.
        /// </summary>
        protected List<Variable> WorkflowVariables { get; set; }

        /// <summary>
        /// Holds an XML-serialized dictionary that maps a field key to a .NET type name such as
        /// System.Int32. Keys missing from it, or mapped to an empty type, get no variable.
        /// </summary>
        protected string SerializedFieldTypes { get; set; }




        protected override void BeforeInternalExecute(NativeActivityContext context)
        {

            base.BeforeInternalExecute(context);
        }

        /// <summary>
        /// LoadFields and UpdateFields send these ids to the service, so they must be copied here
        /// before either of them runs.
        /// </summary>
        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {

            // The root must be a GartaniaSequenceActivity, otherwise this cast throws while the
            // workflow is being built.
            this.TableId = ((GartaniaSequenceActivity)metadata.Environment.Root).TableId;
            this.RecordId = ((GartaniaSequenceActivity)metadata.Environment.Root).RecordId;
            this.WorkflowVersionId = ((GartaniaSequenceActivity)metadata.Environment.Root).WorkflowVersionId;

            base.CacheMetadata(metadata);
        }

        /// <summary>
        /// Must run while metadata is cached, because implementation variables can only be declared
        /// then. Any failure, such as a value that does not parse, is logged and reported as a
        /// validation error instead of thrown. Variables declared before the failure remain in
        /// place.
        /// </summary>
        protected void LoadFields(NativeActivityMetadata metadata)
        {

            if (WorkflowVariables == null)
            {
                WorkflowVariables = new List<Variable>();
            }

            try
            {
                string serverData = string.Empty;
                // serverData is filled through the ref parameter. An empty reply skips all field
                // variables, but the internal-property variables below are still declared.
                SharedGartaNiaWebService.ReloadGartaNiaData(InstanceId.ToString(), WorkflowVersionId, RecordId, TableId, ref serverData);
                if (!string.IsNullOrEmpty(serverData))
                {
                    GartaNiaDictionary<string, string> serverResult = GartaNiaDictionary<string, string>.FromXmlString(serverData);
                    GartaNiaDictionary<string, string> fieldTypes = GartaNiaDictionary<string, string>.FromXmlString(SerializedFieldTypes);
                    foreach (var d in serverResult)
                    {
                        //if the key is not of field type , continue
                        if (fieldTypes.ContainsKey(d.Key))
                        {

                            // Keys that are themselves "datetime" or "date", in any case, are
                            // skipped whatever their mapped type is, so no field variable is
                            // created for them.
                            if (d.Key.ToLower() == "datetime" || d.Key.ToLower() == "date")
                            {
                                continue;
                            }


                            string type = fieldTypes[d.Key];

                            if (string.IsNullOrEmpty(type))
                            {
                                continue;
                            }
                            else
                            {
                                // Lower-casing makes the comparisons below case-insensitive, so
                                // "System.Int32" matches "system.int32". A type not listed below
                                // produces no variable.
                                type = type.ToLower();
                            }

                            if (type == "system.string")
                            {
                                // The variable name is the lower-cased key, so "Amount" becomes
                                // "amount", which is the name UpdateFields searches for.
                                Variable<string> v = new Variable<string>(d.Key.ToLower(), d.Value);
                                metadata.AddImplementationVariable(v);
                                this.WorkflowVariables.Add(v);
                            }

                            if (type == "system.int32")
                            {
                                Variable<int?> v;

                                if (string.IsNullOrEmpty(d.Value))
                                {
                                    // An empty value gives the variable a null default instead of
                                    // being parsed.
                                    Expression<Func<ActivityContext, int?>> expression = ctx => null;
                                    v = new Variable<int?>(d.Key.ToLower(), expression);

                                }
                                else
                                {
                                    // The invariant culture makes parsing independent of the
                                    // server locale. A value such as "12.5" or "abc" throws here
                                    // and ends up in the catch below.
                                    v = new Variable<int?>(d.Key.ToLower(), int.Parse(d.Value, CultureInfo.InvariantCulture));
                                }

                                metadata.AddImplementationVariable(v);
                                this.WorkflowVariables.Add(v);
                            }

                            if (type == "system.double")
                            {
                                Variable<double?> v;

                                if (string.IsNullOrEmpty(d.Value))
                                {
                                    Expression<Func<ActivityContext, double?>> expression = ctx => null;
                                    v = new Variable<double?>(d.Key.ToLower(), expression);
                                }
                                else
                                {
                                    // With the invariant culture, "3.5" parses as 3.5. "3,5" reads
                                    // the comma as a thousands separator and gives 35.
                                    v = new Variable<double?>(d.Key.ToLower(), double.Parse(d.Value, CultureInfo.InvariantCulture));
                                }

                                metadata.AddImplementationVariable(v);
                                WorkflowVariables.Add(v);
                            }

                            if (type == "system.boolean")
                            {
                                Variable<bool?> v;

                                if (string.IsNullOrEmpty(d.Value))
                                {
                                    Expression<Func<ActivityContext, bool?>> expression = ctx => null;
                                    v = new Variable<bool?>(d.Key.ToLower(), expression);
                                }
                                else
                                {
                                    // bool.Parse accepts "true" or "false" in any case. Values
                                    // such as "1" or "yes" throw and are reported through the
                                    // catch.
                                    v = new Variable<bool?>(d.Key.ToLower(), bool.Parse(d.Value));
                                }

                                metadata.AddImplementationVariable(v);
                                this.WorkflowVariables.Add(v);
                            }

                            if (type == "system.datetime")
                            {
                                Variable<DateTime?> v;

                                if (!string.IsNullOrEmpty(d.Value))
                                {
                                    // Dates arrive as OLE Automation numbers: the integer part
                                    // counts days and the fraction is the time of day, so a value
                                    // ending in .25 means 06:00.
                                    v = new Variable<DateTime?>(d.Key.ToLower(), DateTime.FromOADate(double.Parse(d.Value, CultureInfo.InvariantCulture)));
                                }
                                else
                                {
                                    Expression<Func<ActivityContext, DateTime?>> expression = ctx => null;
                                    v = new Variable<DateTime?>(d.Key.ToLower(), expression);
                                }
                                metadata.AddImplementationVariable(v);

                                this.WorkflowVariables.Add(v);
                            }

                        }
                    }
                }

                // Each internal property becomes a string variable named by its lower-cased key
                // with "workflow." removed, so "Workflow.Initiator" becomes "initiator".
                foreach (var ip in InternalProperties.Propertis.Keys)
                {

                    Variable<string> v = new Variable<string>(ip.ToString().ToLower().Replace("workflow.", ""), InternalProperties.Propertis[ip].ToString());
                    metadata.AddImplementationVariable(v);
                    this.WorkflowVariables.Add(v);
                }

            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                // Recording the message as a validation error makes the workflow fail validation
                // rather than throw out of metadata caching.
                metadata.AddValidationError(ex.Message);
            }
        }

        /// <summary>
        /// Re-reads the record at run time and converts each value the same way LoadFields does. A
        /// field with no declared variable of matching name and type is skipped, so fields added on
        /// the server after LoadFields are ignored.
        /// </summary>
        protected void UpdateFields(ActivityContext context)
        {
            try
            {
                string serverData = string.Empty;
                // Unlike LoadFields, this call passes 0 instead of WorkflowVersionId.
                SharedGartaNiaWebService.ReloadGartaNiaData(InstanceId.ToString(), 0, RecordId, TableId, ref serverData);


                if (!string.IsNullOrEmpty(serverData))
                {
                    GartaNiaDictionary<string, string> serverResult = GartaNiaDictionary<string, string>.FromXmlString(serverData);
                    GartaNiaDictionary<string, string> fieldTypes = GartaNiaDictionary<string, string>.FromXmlString(SerializedFieldTypes);



                    foreach (KeyValuePair<string, string> d in serverResult)
                    {
                        //if the key is not of field type , continue
                        if (!fieldTypes.ContainsKey(d.Key))
                        {
                            continue;
                        }

                        string type = fieldTypes[d.Key];

                        if (string.IsNullOrEmpty(type))
                        {
                            continue;
                        }
                        else
                        {
                            type = type.ToLower();
                        }

                        if (type == "system.string")
                        {
                            // The as cast yields null when the found variable has another type,
                            // for example a field now mapped to System.Int32 whose variable was
                            // declared as a string. That field is then skipped.
                            Variable<String> v = WorkflowVariables.Where(x => x.Name == d.Key.ToLower()).FirstOrDefault() as Variable<String>;

                            if (v == null)
                            {
                                continue;
                            }


                            v.Set(context, d.Value);
                        }

                        if (type == "system.int32")
                        {
                            Variable<int?> v = WorkflowVariables.Where(x => x.Name == d.Key.ToLower()).FirstOrDefault() as Variable<int?>;

                            if (v == null)
                            {
                                continue;
                            }

                            if (!string.IsNullOrEmpty(d.Value))
                            {
                                v.Set(context, int.Parse(d.Value, CultureInfo.InvariantCulture));
                            }
                            else
                            {
                                // An empty value clears the variable to null instead of keeping
                                // its earlier value.
                                v.Set(context, null);
                            }
                        }

                        if (type == "system.double")
                        {
                            Variable<double?> v = WorkflowVariables.Where(x => x.Name == d.Key.ToLower()).FirstOrDefault() as Variable<double?>;

                            if (v == null)
                            {
                                continue;
                            }

                            if (!string.IsNullOrEmpty(d.Value))
                            {
                                v.Set(context, double.Parse(d.Value, CultureInfo.InvariantCulture));
                            }
                            else
                            {
                                v.Set(context, null);
                            }
                        }

                        if (type == "system.boolean")
                        {
                            Variable<bool?> v = WorkflowVariables.Where(x => x.Name == d.Key.ToLower()).FirstOrDefault() as Variable<bool?>;

                            if (v == null)
                            {
                                continue;
                            }

                            if (!string.IsNullOrEmpty(d.Value))
                            {
                                v.Set(context, bool.Parse(d.Value));
                            }
                            else
                            {
                                v.Set(context, null);
                            }
                        }

                        if (type == "system.datetime")
                        {
                            Variable<DateTime?> v = WorkflowVariables.Where(x => x.Name == d.Key.ToLower()).FirstOrDefault() as Variable<DateTime?>;

                            if (v == null)
                            {
                                continue;
                            }


                            if (!string.IsNullOrEmpty(d.Value))
                            {
                                v.Set(context, DateTime.FromOADate(double.Parse(d.Value, CultureInfo.InvariantCulture)));
                            }
                            else
                            {
                                v.Set(context, null);
                            }

                        }
                    }

                    // Internal properties are refreshed only inside this block, so an empty server
                    // reply leaves them at their previous values.
                    foreach (object ip in InternalProperties.Propertis.Keys)
                    {
                        Variable<string> v = WorkflowVariables.Where(x => x.Name == ip.ToString().ToLower().Replace("workflow.", "")).FirstOrDefault() as Variable<string>;
                        if (v != null)
                        {
                            v.Set(context, InternalProperties.Propertis[ip]);
                        }
                    }

                }


            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                // Rethrowing lets the failure reach the running activity, whereas LoadFields only
                // records a validation error.
                throw;
            }
        }
    }
}
