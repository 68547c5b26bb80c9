/*
 * Plain data holder with public mutable fields: two integers, pid and Id, plus a string name and
 * value.
 */
namespace SqlDbOperating
{
  public  class ProperClass
    {
        public int pid;
        public int Id;
        public string name;
        public string value;
    }
}
