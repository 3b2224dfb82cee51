using System;
using System.Reflection;
using System.Reflection.Emit;

namespace Shareable
{
    public class ProxyResolver
    {
        static System.ModuleHandle module;
        public static string TypeName;
        static ProxyResolver()
        {
            TypeName = "{FE3C441D-DF9D-407b-917D-0B4471A8296C}";
            // All tokens below resolve against the first module of this assembly.
            module = System.Reflection.Assembly.GetExecutingAssembly().GetModules()[0].ModuleHandle;
        }
        [Obfuscation]
        public static void Resolve(int proxyDelegateTypeToken)
        {
            Type wrapperType;
            try
            {
                // 0x02 marks the TypeDef table, so a caller value of 0 gives row 1 (0x02000001). A
                // type that cannot be resolved ends the call.
                wrapperType = System.Type.GetTypeFromHandle(module.ResolveTypeHandle(0x02000001 + proxyDelegateTypeToken));
            }
            catch
            {
                return;
            }
            // Each static non-public field is a delegate slot, and its name encodes the target
            // method.
            foreach (FieldInfo field in wrapperType.GetFields(BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.GetField))
            {
                MethodInfo targetMethod;
                Delegate stubMethod;
                string ldStr = field.Name;
                bool isStubVirtual = false;
                // A trailing '%' means the target is called with callvirt rather than call.
                if (ldStr.EndsWith("%"))
                {
                    isStubVirtual = true;
                    ldStr = ldStr.TrimEnd(new char[] { '%' });
                }
                // The name is base64 of a little-endian 32-bit row offset into the MemberRef table
                // (0x0a).
                var ldTok = BitConverter.ToUInt32(Convert.FromBase64String(ldStr), 0);
                try
                {
                    targetMethod = (MethodInfo)System.Reflection.MethodBase.GetMethodFromHandle(module.ResolveMethodHandle((int)ldTok + 0xa000001));
                }
                catch
                {
                    // A target that cannot be resolved leaves the field unset and moves on to the
                    // next.
                    continue;
                }
                if (targetMethod.IsStatic)
                {
                    try
                    {
                        // Static targets bind directly to the field's delegate type.
                        stubMethod = System.Delegate.CreateDelegate(field.FieldType, targetMethod, true);
                    }
                    catch (System.Exception)
                    {
                        continue;
                    }
                }
                else
                {
                    ParameterInfo[] targetMethodParams = targetMethod.GetParameters();
                    int delegateMethodParamsCount = targetMethodParams.Length + 1;
                    Type[] delegateMethodParams = new Type[delegateMethodParamsCount];
                    // For instance targets the receiver comes first as object, so the stub takes
                    // one more parameter than the target.
                    delegateMethodParams[0] = typeof(System.Object);
                    for (int i = 1; i < delegateMethodParamsCount; i++)
                        delegateMethodParams[i] = targetMethodParams[i - 1].ParameterType;
                    DynamicMethod dynCall = new DynamicMethod(string.Empty, targetMethod.ReturnType, delegateMethodParams, wrapperType, true);
                    ILGenerator ilGen = dynCall.GetILGenerator();
                    // Arguments are loaded in order: receiver, then each target parameter.
                    ilGen.Emit(OpCodes.Ldarg_0);
                    if (delegateMethodParamsCount > 1)
                        ilGen.Emit(OpCodes.Ldarg_1);
                    if (delegateMethodParamsCount > 2)
                        ilGen.Emit(OpCodes.Ldarg_2);
                    if (delegateMethodParamsCount > 3)
                        ilGen.Emit(OpCodes.Ldarg_3);
                    if (delegateMethodParamsCount > 4)
                    {
                        for (int i = 4; i < delegateMethodParamsCount; i++)
                            ilGen.Emit(OpCodes.Ldarg_S, (byte)i);
                    }
                    ilGen.Emit(isStubVirtual ? OpCodes.Callvirt : OpCodes.Call, targetMethod);
                    ilGen.Emit(OpCodes.Ret);
                    try
                    {
                        // The stub is bound to wrapperType, so it must match that delegate's
                        // signature.
                        stubMethod = dynCall.CreateDelegate(wrapperType);
                    }
                    catch (Exception)
                    {
                        continue;
                    }
                }
                try
                {
                    // Failures to assign are ignored, leaving the field null.
                    field.SetValue(null, stubMethod);
                }
                catch { }
            }
        }
    }
}
