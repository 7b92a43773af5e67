@echo off
rem Stand-in for the MTConnect agent's start batch file: starts the agent stand-in (stubs/Agent).
agent.exe %*
