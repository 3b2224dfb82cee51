using System;
using System.Collections;
using System.Reflection;

namespace Shareable
{
    [Serializable()]
    public class ObjectComparer : IComparer
    {
        protected string[] Fields;
        protected bool[] Descending;

        //takes any number of fields to be used as 
        //the sort key
        public ObjectComparer(params string[] fields) : this(fields, new bool[fields.Length]) {}

        public ObjectComparer(string[] fields, bool[] descending)
        {
            Fields=fields;
            Descending=descending;
        }
        public int Compare(object x, object y)
        {
            Type tx=x.GetType();
            Type ty=y.GetType();

            //compare each field until the values are not equal
            for(int i=0;i<Fields.Length;++i)
            {
                //get the named property
                PropertyInfo pix=tx.GetProperty(Fields[i]);
                PropertyInfo piy=ty.GetProperty(Fields[i]);

                IComparable xval=(IComparable)pix.GetValue(x,null);
                object yval=piy.GetValue(y,null);

                int result=xval.CompareTo(yval);

                if(result!=0)
                {
                    //descending?
                    bool desc=Descending[i];
                    if(desc)
                    {
                        return -result;
                    }
                    
                    return result;
                }
            }

            return 0; //exact match
        }
    }
}
