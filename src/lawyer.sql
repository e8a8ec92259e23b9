-- lawyer.sql: SQLite schema and seed rows of the lawyer case-management program's local database (lawyer.mdb).

CREATE TABLE [案件信息] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案号] TEXT,
    [案件名称] TEXT,
    [案件类型] TEXT,
    [扩展1] TEXT,
    [案件来源] TEXT,
    [当事人] TEXT,
    [受理日期] DATETIME,
    [当事人电话] TEXT,
    [对方当事人] TEXT,
    [代理阶段] TEXT,
    [诉讼请求] TEXT,
    [标的额] DOUBLE,
    [诉讼利息] DOUBLE,
    [贷款种类] TEXT,
    [受理机关] TEXT,
    [立案时间] DATETIME,
    [法官] TEXT,
    [扩展2] TEXT,
    [开庭时间] DATETIME,
    [扩展3] TEXT,
    [结案日期] DATETIME,
    [当事人住址] TEXT,
    [备注] TEXT,
    [贷款逾期天数] INTEGER,
    [诉讼费收取] TEXT,
    [诉讼费金额] DOUBLE,
    [公告费] DOUBLE,
    [补交诉讼费] DOUBLE,
    [案件结果] TEXT,
    [撤诉原因] TEXT,
    [约申请执行时间] DATETIME,
    [退诉讼费金额] DOUBLE,
    [退公告费金额] DOUBLE,
    [执行立案时间] DATETIME,
    [执行标的] DOUBLE,
    [执行利息] DOUBLE,
    [收回公告费] DOUBLE,
    [收回诉讼费] DOUBLE,
    [结案原因] TEXT,
    [剩余金额] DOUBLE,
    [利息] DOUBLE,
    [法院执行情况] TEXT,
    [其他费用] DOUBLE,
    [费用名称] TEXT,
    [执行案号] TEXT,
    [执行法官] TEXT,
    [执行法官电话] TEXT,
    [案由分类] TEXT,
    [诉讼地位] TEXT,
    [举证期限日] DATETIME,
    [判决送达时间] DATETIME,
    [裁定送达时间] DATETIME,
    [管辖权截止日] DATETIME,
    [查封截止日] DATETIME,
    [冻结截止日] DATETIME,
    [扣押截止日] DATETIME,
    [诉讼标的合计] DOUBLE,
    [执行标的合计] DOUBLE,
    [收回案件款合计] DOUBLE,
    [客户挽回损失] DOUBLE,
    [代理费] DOUBLE,
    [扣除税费] DOUBLE
);

CREATE TABLE [案件进展] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [案件进展] TEXT,
    [待办] BOOLEAN,
    [完成] BOOLEAN,
    [计划开始时间] DATETIME,
    [计划完成时间] DATETIME,
    [完成时间] DATETIME,
    [备注] TEXT
);

CREATE TABLE [收回案件款] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [收回日期] DATETIME,
    [执行收回人] TEXT,
    [收回本金] DOUBLE,
    [收回利息] DOUBLE,
    [备注] TEXT
);

CREATE TABLE [对方当事人] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [名称] TEXT,
    [类型] TEXT,
    [电话] TEXT,
    [地址] TEXT
);

CREATE TABLE [案例法规库] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [主题] TEXT,
    [关键词1] TEXT,
    [关键词2] TEXT,
    [关键词3] TEXT,
    [类型] TEXT,
    [分类] TEXT,
    [内容] TEXT
);

CREATE TABLE [法规库分类] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [上级] TEXT,
    [名称] TEXT
);

CREATE TABLE [案由分类] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [一级] TEXT,
    [二级] TEXT,
    [三级] TEXT,
    [四级] TEXT
);

CREATE TABLE [受理机关] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [名称] TEXT,
    [地址] TEXT,
    [电话] TEXT
);

CREATE TABLE [保全信息] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件名称] TEXT,
    [保全类型] TEXT,
    [保全财产] TEXT,
    [保全金额] DOUBLE,
    [保全日期] DATETIME,
    [截止日期] DATETIME,
    [备注] TEXT
);

CREATE TABLE [工作流程模板] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [模板名称] TEXT
);

CREATE TABLE [模板明细] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [模板ID] INTEGER,
    [流程节点] TEXT,
    [备注] TEXT
);

CREATE TABLE [顾问单位] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [单位名称] TEXT,
    [联系人] TEXT,
    [联系电话] TEXT,
    [顾问费] DOUBLE,
    [备注] TEXT
);

CREATE TABLE [工作记录] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [单位ID] INTEGER,
    [事务类型] TEXT,
    [工作内容] TEXT,
    [开始时间] DATETIME,
    [结束时间] DATETIME,
    [工作时长] DOUBLE,
    [收费金额] DOUBLE
);

CREATE TABLE [贷款案件] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [单位ID] INTEGER,
    [贷款方] TEXT,
    [案件名称] TEXT,
    [贷款金额] DOUBLE,
    [备注] TEXT
);

CREATE TABLE [人损赔偿] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [受害人] TEXT,
    [年龄] INTEGER,
    [户籍] TEXT,
    [伤残等级] INTEGER,
    [医疗费] DOUBLE,
    [误工起始日] DATETIME,
    [误工截止日] DATETIME,
    [误工天数] INTEGER,
    [日工资] DOUBLE,
    [误工费] DOUBLE,
    [护理起始日] DATETIME,
    [护理截止日] DATETIME,
    [护理天数] INTEGER,
    [护理费] DOUBLE,
    [住院天数] INTEGER,
    [住院伙食补助费] DOUBLE,
    [营养费] DOUBLE,
    [交通费] DOUBLE,
    [残疾赔偿金] DOUBLE,
    [被扶养人生活费] DOUBLE,
    [精神损害抚慰金] DOUBLE,
    [赔偿总额] DOUBLE,
    [备注] TEXT
);

CREATE TABLE [被抚养人] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [人损赔偿ID] INTEGER,
    [姓名] TEXT,
    [年龄] INTEGER,
    [抚养年限] INTEGER,
    [抚养人数] INTEGER
);

CREATE TABLE [伤残指数] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [伤残等级] INTEGER,
    [赔偿指数] DOUBLE
);

CREATE TABLE [工伤参数] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [伤残等级] INTEGER,
    [伤残补助金月数] INTEGER,
    [伤残津贴比例] DOUBLE
);

CREATE TABLE [计算参数] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [省份] TEXT,
    [城市] TEXT,
    [年度] TEXT,
    [全国城镇收入] DOUBLE,
    [全国农村收入] DOUBLE,
    [当地城镇收入] DOUBLE,
    [当地农村收入] DOUBLE,
    [当地平均工资] DOUBLE,
    [城镇消费支出] DOUBLE,
    [农村消费支出] DOUBLE
);

CREATE TABLE [利率表] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [调整日期] DATETIME,
    [截止日期] DATETIME,
    [六月内] DOUBLE,
    [六月至一年] DOUBLE,
    [一年至三年] DOUBLE,
    [三年至五年] DOUBLE,
    [五年以上] DOUBLE
);

CREATE TABLE [提醒] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件名称] TEXT,
    [提醒事项] TEXT
);

CREATE TABLE [用户] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [用户名] TEXT,
    [密码] TEXT,
    [email] TEXT,
    [cid] TEXT,
    [reg] BOOLEAN,
    [rtype] TEXT,
    [rcode] TEXT,
    [uid] TEXT
);

CREATE TABLE [手机提醒] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [邮箱] TEXT,
    [开启] BOOLEAN
);

INSERT INTO [用户] ([用户名], [密码], [email], [cid], [reg], [rtype], [rcode], [uid]) VALUES ('律师', NULL, NULL, NULL, 0, NULL, NULL, NULL);
INSERT INTO [手机提醒] ([邮箱], [开启]) VALUES ('', 0);
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '合同纠纷', '借款合同纠纷', '金融借款合同纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '合同纠纷', '借款合同纠纷', '民间借贷纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '合同纠纷', '买卖合同纠纷', '分期付款买卖合同纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '侵权责任纠纷', '机动车交通事故责任纠纷', '机动车交通事故责任纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('刑事', '侵犯财产罪', '诈骗罪', '诈骗罪');
