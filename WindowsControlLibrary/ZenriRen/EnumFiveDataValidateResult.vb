' Validation results with implicit Byte values from 0: 正常 is 0, 未知错误 is 22 and 没有签收数据 is 23.
' Inserting a member shifts every later value.
Namespace ZenriRen
Public Enum EnumFiveDataValidateResult As Byte
    正常
    装箱单不存在
    装箱单线路编号有误
    装箱单的接收方项目有误
    装箱单行不存在
    装箱单行物料不存在
    装箱单行物料未分配
    装箱单行单位有误
    现场签收人员设置有误
    签收人员不允许库存事务
    签收日期不能为空
    发出库的库存会计期没打开
    发出库的帐套总账会计期没打开
    接收库的库存会计期没打开
    接收库的帐套总账会计期没打开
    已签收不可以重复签收
    签收数量不能为空
    签收数量不能为0
    采购发运行不存在
    不允许超量接收
    不允许部分签收
    无入库成本
    未知错误
    ''' <summary>
    ''' 由于装箱单物料的签收通道与ERP的通道不一样导致OMS的签收无法同步到ERP。
    ''' </summary>
    没有签收数据
End Enum
End Namespace
