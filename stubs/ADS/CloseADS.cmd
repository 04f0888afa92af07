#!/usr/bin/env bash
# A stand-in for closing the ADS circuit simulator (see RunADS.cmd beside it): the stand-in keeps nothing running.
exit 0
